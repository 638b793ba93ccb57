' Picks MVX elements by turning each candidate's two resistance points into allowed positive
' shear, negative shear and negative moment, matched to the ratio of the design moment to the
' design shear. Candidates are filtered by height, by bar counts and by element length; scaled to
' the element length; and, for an OD height offset, checked against a concrete edge-failure
' utilization. Each candidate gets a type string from SetTypeMvx, which is used to look up its
' data element. Candidates below the utilization limit go into one selectable list. After
' SupportCustom has run on that list, SortAndSelect picks the element to return.
Imports HIT.Contract
Imports HIT.Data.Elements
Imports HIT.Data.Elements.Poco
Imports SellaVia.Math
Imports HIT.Project


Namespace Mvx
    ''' <summary>
    ''' Both Create overloads share the same algorithm and differ only in where the resistance
    ''' points, bar counts and exclusion flags come from, so any change to one must be repeated in
    ''' the other.
    ''' </summary>
    Friend NotInheritable Class Factory
        Inherits AbstractSelectedElementFactory(Of Parameter)

        ''' <summary>
        ''' One instance per factory, used by both Create overloads to compute the edge-failure
        ''' utilization when the bearing has an OD height offset.
        ''' </summary>
        Private resistanceCalculationHeightOffsetOD As ResistanceCalculationHeightOffsetOD_II = New ResistanceCalculationHeightOffsetOD_II

        ''' <summary>
        ''' Passes all three factories to the base class, which exposes them as the m_ fields used
        ''' below.
        ''' </summary>
        Public Sub New(hit2ElementFactory As ISimpleFactory(Of IHit2Element), selectableElementFactory As ISimpleFactory(Of ISelectableHitElement(Of HIT.Contract.IHit2Element)), concreteEdgeFailureFactory As IConcreteEdgeFailureFactory)
            MyBase.New(hit2ElementFactory, selectableElementFactory, concreteEdgeFailureFactory)
        End Sub
#Region "Calculation"

        ''' <summary>
        ''' Builds one candidate per Hit2Resistance, where (M1, V1) and (M2, V2) are the two
        ''' resistance points. It keeps candidates that pass the length, offset and utilization
        ''' checks, then lets SortAndSelect choose the result.
        ''' </summary>
        Public Overrides Function Create(ByVal elements As IEnumerable(Of Hit2Resistance), ByVal parameter As Parameter) As ISelectableHitElement
            Dim selElements As ISelectableHitElement(Of HIT.Contract.IHit2Element) = m_selectableElementFactory.Create
            Dim resistance As Hit2Resistance

            ' ElementAt is called once per index, so a source that is not an indexed list is
            ' walked again for every element.
            For i As Integer = 0 To elements.Count - 1
                resistance = elements.ElementAt(i)
                Dim hit2Element As Hit2Element = m_hit2ElementFactory.Create
                Dim M1 As Double = resistance.M1
                Dim M2 As Double = resistance.M2
                Dim V1 As Double = resistance.V1
                Dim V2 As Double = resistance.V2

                ' Starting envelope for when both resistance points are the same within 0.001: the
                ' weaker moment and the larger shear, with the negative shear mirrored. Positive
                ' moment is always zero.
                hit2Element.allow_Mplus = 0
                hit2Element.allow_Mminus = Math.Min(M1, M2)
                hit2Element.allow_Vplus = Math.Max(V1, V2)
                hit2Element.allow_Vminus = -Math.Max(V1, V2)
                Dim Mmin_Cheching As Double
                ' Only when the two points differ is the envelope read along the straight line
                ' between them, using the direction of the design load m_2/v_1.
                If ((Math.Abs(M1 - M2) > 0.001) Or (Math.Abs(V1 - V2) > 0.001)) Then
                    ' A zero v_1 with a non-zero m_2 makes k_new infinite, which falls into the
                    ' k_new >= k_inf branch and selects point 2.
                    Dim k_new As Double = Math.Abs(parameter.m_2 / parameter.v_1)
                    Dim k As Double = Math.Abs(M1 / V1)
                    Dim k_inf As Double = Math.Abs(M2 / V2)
                    ' If the load ratio is no steeper than point 1's ratio, point 1 governs
                    ' outright. If it is at least point 2's ratio, point 2 governs. Otherwise the
                    ' intersection is computed below.
                    If k_new <= k Then
                        hit2Element.allow_Vplus = V1
                        hit2Element.allow_Mminus = M1
                    Else
                        If k_new >= k_inf Then
                            hit2Element.allow_Vplus = V2
                            hit2Element.allow_Mminus = M2
                        Else
                            ' Intersects the line through both points with V = k_newinv·|M|. With
                            ' M1=-20, V1=100, M2=-40, V2=50, m_2=-30, v_1=60: slope deltaV/deltaM
                            ' = 50/-20 = -2.5 and k_newinv = 2, so UntersterM = (100+50)/4.5 =
                            ' 33.33 and UntersterV = 66.67.
                            Dim deltaV As Double = V1 - V2
                            Dim deltaM As Double = M2 - M1
                            Dim k_newinv As Double = Math.Abs(parameter.v_1 / parameter.m_2)
                            Dim UntersterM As Double = (V1 - deltaV / deltaM * Math.Abs(M1)) / (k_newinv - deltaV / deltaM)
                            Dim UntersterV As Double = k_newinv * UntersterM
                            hit2Element.allow_Vplus = Math.Min(UntersterV, V1)
                            ' Clamps the intersection to the segment. In the example, Vplus =
                            ' min(66.67, 100) = 66.67 and Mminus = max(-33.33, -40) = -33.33.
                            hit2Element.allow_Mminus = Math.Max(-UntersterM, M2)
                        End If
                    End If
                End If
                ' The negative-shear pass below overwrites allow_Mminus, so the positive-shear
                ' result is saved here so the two can be combined afterwards.
                Mmin_Cheching = hit2Element.allow_Mminus
                ' Same interpolation as above, but driven by v_2, and it sets the negative shear
                ' instead of the positive one.
                If ((Math.Abs(M1 - M2) > 0.001) Or (Math.Abs(V1 - V2) > 0.001)) Then
                    Dim k_new As Double = Math.Abs(parameter.m_2 / parameter.v_2)
                    Dim k As Double = Math.Abs(M1 / V1)
                    Dim k_inf As Double = Math.Abs(M2 / V2)
                    If k_new <= k Then
                        hit2Element.allow_Vminus = -V1
                        hit2Element.allow_Mminus = M1
                    Else
                        If k_new >= k_inf Then
                            hit2Element.allow_Vminus = -V2
                            hit2Element.allow_Mminus = M2
                        Else
                            Dim deltaV As Double = V1 - V2
                            Dim deltaM As Double = M2 - M1
                            Dim k_newinv As Double = Math.Abs(parameter.v_2 / parameter.m_2)
                            Dim UntersterM As Double = (V1 - deltaV / deltaM * Math.Abs(M1)) / (k_newinv - deltaV / deltaM)
                            Dim UntersterV As Double = k_newinv * UntersterM
                            hit2Element.allow_Vminus = -Math.Min(UntersterV, V1)
                            hit2Element.allow_Mminus = Math.Max(-UntersterM, M2)
                        End If
                    End If
                End If
                ' Keeps the larger of the two moment limits. For negative moments this is the one
                ' with the smaller magnitude, so both shear directions are satisfied.
                hit2Element.allow_Mminus = Math.Max(hit2Element.allow_Mminus, Mmin_Cheching)
                hit2Element.h = parameter.h
                hit2Element.Length = parameter.l
                hit2Element.MainType = "MVX"

                ' Bar counts are read as doubles because they are divided by 2 or 4 below for
                ' shorter elements.
                Dim ElementCSB As Double = resistance.Height.Diameter.Properties.CSB
                Dim ElementTB As Double = resistance.Height.Diameter.Properties.TB
                ' Keeps the unscaled tension-bar count, which SetTypeMvx uses to decide on the -SK
                ' suffix.
                Dim ElementTBperMeter As Double = ElementTB

                ' Heights above 300.001 are accepted only when both counts are at least 4. Other
                ' candidates are dropped without touching the result list.
                If (parameter.h <= 300.001) OrElse (ElementCSB >= 4 And ElementTB >= 4) Then

                    ' For l = 500 the counts are halved, so the candidate is skipped when it is
                    ' flagged as excluded or either count is odd. For example, TB 8 and CSB 6
                    ' become 4 and 3.
                    If Math.Abs(parameter.l - 500) < 0.001 Then
                        If resistance.Height.Diameter.ExcludedHalve OrElse MathPlus.Round(Of Integer)(ElementCSB, 0) Mod 2 <> 0 Or MathPlus.Round(Of Integer)(ElementTB, 0) Mod 2 <> 0 Then Continue For
                        ElementCSB = ElementCSB / 2 : ElementTB = ElementTB / 2
                    End If
                    ' The same rule for l = 250, needing counts divisible by 4. Only one of the
                    ' two branches can match, because the lengths differ.
                    If Math.Abs(parameter.l - 250) < 0.001 Then
                        If resistance.Height.Diameter.QuartersExcluded OrElse MathPlus.Round(Of Integer)(ElementCSB, 0) Mod 4 <> 0 Or MathPlus.Round(Of Integer)(ElementTB, 0) Mod 4 <> 0 Then Continue For
                        ElementCSB = ElementCSB / 4 : ElementTB = ElementTB / 4
                    End If
                    ' Only an OD height offset adds the edge-failure check. The halved or
                    ' quartered shear-bar count is passed as an integer together with the larger
                    ' absolute design shear.
                    If parameter.BearingProperties IsNot Nothing Then
                        If parameter.BearingProperties.HightOffsetType = HeightOffsetType.OD Then
                            Dim beta As Double = resistanceCalculationHeightOffsetOD.BetaMVX(parameter.ConcreteMin, parameter.ConcreteSlab, parameter.insulatingWidth, parameter.l, parameter.h - parameter.nomC, CInt(ElementCSB), 12, Math.Abs(parameter.m_2), Math.Max(parameter.v_1, Math.Abs(parameter.v_2)))
                            hit2Element.ConcreteEdgeFailure = m_concreteEdgeFailureFactory.Create(beta)
                            ' The edge-failure result is attached before the limit check, but a
                            ' candidate over the limit is skipped and never reaches the list.
                            If beta > parameter.MaximumUtilization Then Continue For
                        End If
                    End If

                    SetStaticForces(hit2Element, parameter.staticForces, parameter.loadFactor)

                    ' A GeometryCase containing "Case1_" switches on the ratio check flag for this
                    ' element.
                    hit2Element.IsCheck_Med_RatioWithNull = parameter.GeometryCase.Contains("Case1_")

                    ' The enum's name text becomes the HP/SP part of the type string, and
                    ' SetTypeMvx compares it with "HP" and "SP".
                    Dim insulatingWidthText As String = parameter.insulatingWidth.ToString()
                    Dim Inc_ESText As String = String.Empty
                    If parameter.SlabType = SlabType.PrefabricatedSlab Then
                        Inc_ESText = "-ES"
                    End If

                    ' The scaled counts go into the type name, and the unscaled tension-bar count
                    ' decides the -SK rule.
                    SetTypeMvx(hit2Element, ElementTBperMeter, ElementTB, ElementCSB, insulatingWidthText, Inc_ESText, parameter)


                    If Not ReferenceEquals(parameter.DataElementFactory, Nothing) Then
                        ' The data element is found by the exact type string, so the format in
                        ' SetTypeMvx must match the keys of DataElementFactory.
                        hit2Element.Data = parameter.DataElementFactory.GetElement(hit2Element.Type)
                    End If


                    ' Both utilizations must be strictly below MaximumUtilization; equal to the
                    ' limit is rejected.
                    If hit2Element.utiliz_M < parameter.MaximumUtilization And hit2Element.utiliz_V < parameter.MaximumUtilization Then
                        selElements.ElementList.Add(hit2Element)
                    End If

                    ' Runs even for candidates that were not added to the list.
                    SetArticleNumberWeight(hit2Element)
                End If
            Next

            ' SupportCustom runs before SortAndSelect, so anything it does to the list is part of
            ' the selection.
            SupportCustom(selElements, parameter)

            SortAndSelect(selElements, parameter)

            ' SortAndSelect takes selElements ByRef and sets it to Nothing when the list is empty,
            ' so callers can receive Nothing here.
            Return selElements
        End Function

        ''' <summary>
        ''' Same algorithm as the Hit2Resistance overload. Here the resistance points, Csb/Tb counts
        ''' and Exclude50/Exclude25 flags come straight from each IHitElementWithResistance.
        ''' </summary>
        Public Overrides Function Create(ByVal elements As IEnumerable(Of IHitElementWithResistance), ByVal parameter As Parameter) As ISelectableHitElement
            Dim selElements As ISelectableHitElement(Of HIT.Contract.IHit2Element) = m_selectableElementFactory.Create

            For Each elementWithResistance As IHitElementWithResistance In elements
                Dim hit2Element As Hit2Element = m_hit2ElementFactory.Create()
                Dim M1 As Double = elementWithResistance.M1
                Dim M2 As Double = elementWithResistance.M2
                Dim V1 As Double = elementWithResistance.V1
                Dim V2 As Double = elementWithResistance.V2

                hit2Element.allow_Mplus = 0
                hit2Element.allow_Mminus = Math.Min(M1, M2)
                hit2Element.allow_Vplus = Math.Max(V1, V2)
                hit2Element.allow_Vminus = -Math.Max(V1, V2)
                Dim Mmin_Cheching As Double
                ' Positive-shear interpolation between the two points along m_2/v_1, as in the
                ' other overload.
                If ((Math.Abs(M1 - M2) > 0.001) Or (Math.Abs(V1 - V2) > 0.001)) Then
                    Dim k_new As Double = Math.Abs(parameter.m_2 / parameter.v_1)
                    Dim k As Double = Math.Abs(M1 / V1)
                    Dim k_inf As Double = Math.Abs(M2 / V2)
                    If k_new <= k Then
                        hit2Element.allow_Vplus = V1
                        hit2Element.allow_Mminus = M1
                    Else
                        If k_new >= k_inf Then
                            hit2Element.allow_Vplus = V2
                            hit2Element.allow_Mminus = M2
                        Else
                            Dim deltaV As Double = V1 - V2
                            Dim deltaM As Double = M2 - M1
                            Dim k_newinv As Double = Math.Abs(parameter.v_1 / parameter.m_2)
                            Dim UntersterM As Double = (V1 - deltaV / deltaM * Math.Abs(M1)) / (k_newinv - deltaV / deltaM)
                            Dim UntersterV As Double = k_newinv * UntersterM
                            hit2Element.allow_Vplus = Math.Min(UntersterV, V1)
                            hit2Element.allow_Mminus = Math.Max(-UntersterM, M2)
                        End If
                    End If
                End If
                ' Saved so the following negative-shear pass cannot loosen the moment limit.
                Mmin_Cheching = hit2Element.allow_Mminus
                If ((Math.Abs(M1 - M2) > 0.001) Or (Math.Abs(V1 - V2) > 0.001)) Then
                    Dim k_new As Double = Math.Abs(parameter.m_2 / parameter.v_2)
                    Dim k As Double = Math.Abs(M1 / V1)
                    Dim k_inf As Double = Math.Abs(M2 / V2)
                    If k_new <= k Then
                        hit2Element.allow_Vminus = -V1
                        hit2Element.allow_Mminus = M1
                    Else
                        If k_new >= k_inf Then
                            hit2Element.allow_Vminus = -V2
                            hit2Element.allow_Mminus = M2
                        Else
                            Dim deltaV As Double = V1 - V2
                            Dim deltaM As Double = M2 - M1
                            Dim k_newinv As Double = Math.Abs(parameter.v_2 / parameter.m_2)
                            Dim UntersterM As Double = (V1 - deltaV / deltaM * Math.Abs(M1)) / (k_newinv - deltaV / deltaM)
                            Dim UntersterV As Double = k_newinv * UntersterM
                            hit2Element.allow_Vminus = -Math.Min(UntersterV, V1)
                            hit2Element.allow_Mminus = Math.Max(-UntersterM, M2)
                        End If
                    End If
                End If
                ' The final moment limit is the larger of the two passes.
                hit2Element.allow_Mminus = Math.Max(hit2Element.allow_Mminus, Mmin_Cheching)
                hit2Element.h = parameter.h
                hit2Element.Length = parameter.l
                hit2Element.MainType = "MVX"

                Dim ElementCSB As Double = elementWithResistance.Csb
                Dim ElementTB As Double = elementWithResistance.Tb
                Dim ElementTBperMeter As Double = ElementTB

                ' The height and bar-count filter is the same as in the other overload.
                If (parameter.h <= 300.001) OrElse (ElementCSB >= 4 And ElementTB >= 4) Then

                    If Math.Abs(parameter.l - 500) < 0.001 Then
                        ' Exclude50 plays the role of ExcludedHalve and requires even counts for
                        ' the halved length.
                        If elementWithResistance.Exclude50 OrElse MathPlus.Round(Of Integer)(ElementCSB, 0) Mod 2 <> 0 Or MathPlus.Round(Of Integer)(ElementTB, 0) Mod 2 <> 0 Then Continue For
                        ElementCSB = ElementCSB / 2 : ElementTB = ElementTB / 2
                    End If
                    If Math.Abs(parameter.l - 250) < 0.001 Then
                        ' Exclude25 plays the role of QuartersExcluded and requires counts
                        ' divisible by 4.
                        If elementWithResistance.Exclude25 OrElse MathPlus.Round(Of Integer)(ElementCSB, 0) Mod 4 <> 0 Or MathPlus.Round(Of Integer)(ElementTB, 0) Mod 4 <> 0 Then Continue For
                        ElementCSB = ElementCSB / 4 : ElementTB = ElementTB / 4
                    End If
                    If parameter.BearingProperties IsNot Nothing Then
                        If parameter.BearingProperties.HightOffsetType = HeightOffsetType.OD Then
                            ' The edge-failure check for an OD height offset, with the same
                            ' arguments as the other overload.
                            Dim beta As Double = resistanceCalculationHeightOffsetOD.BetaMVX(parameter.ConcreteMin, parameter.ConcreteSlab, parameter.insulatingWidth, parameter.l, parameter.h - parameter.nomC, CInt(ElementCSB), 12, Math.Abs(parameter.m_2), Math.Max(parameter.v_1, Math.Abs(parameter.v_2)))
                            hit2Element.ConcreteEdgeFailure = m_concreteEdgeFailureFactory.Create(beta)
                            If beta > parameter.MaximumUtilization Then Continue For
                        End If
                    End If

                    SetStaticForces(hit2Element, parameter.staticForces, parameter.loadFactor)

                    hit2Element.IsCheck_Med_RatioWithNull = parameter.GeometryCase.Contains("Case1_")

                    Dim insulatingWidthText As String = parameter.insulatingWidth.ToString()
                    Dim Inc_ESText As String = String.Empty
                    If parameter.SlabType = SlabType.PrefabricatedSlab Then
                        Inc_ESText = "-ES"
                    End If

                    SetTypeMvx(hit2Element, ElementTBperMeter, ElementTB, ElementCSB, insulatingWidthText, Inc_ESText, parameter)

                    ' Looks up the data element by the generated type string.
                    If Not ReferenceEquals(parameter.DataElementFactory, Nothing) Then
                        hit2Element.Data = parameter.DataElementFactory.GetElement(hit2Element.Type)
                    End If

                    ' Accepted only below the limit for both moment and shear utilization.
                    If hit2Element.utiliz_M < parameter.MaximumUtilization And hit2Element.utiliz_V < parameter.MaximumUtilization Then
                        selElements.ElementList.Add(hit2Element)
                    End If

                    SetArticleNumberWeight(hit2Element)
                End If
            Next

            ' SupportCustom runs before SortAndSelect, and SortAndSelect may replace selElements
            ' with Nothing.
            SupportCustom(selElements, parameter)

            SortAndSelect(selElements, parameter)

            Return selElements
        End Function

        ''' <summary>
        ''' Builds the element type string from the element's h, the length l, and the cover nomC
        ''' plus incTopCoverConstructive. For example, HP, TB 8, CSB 6, h 200, l 1000 and cover 30
        ''' give "HIT-HP MVX-0806-20-100-30". The -ES text comes before any -SK suffix.
        ''' </summary>
        Protected Sub SetTypeMvx(ByVal Element As Hit2Element, ByVal ElementTBperMeter As Double, ByVal ElementTB As Double, ByVal ElementCSB As Double, ByVal HPSPType As String, ByVal ESType As String, ByVal parameter As Parameter)
            If parameter.BearingProperties IsNot Nothing AndAlso parameter.BearingProperties.HightOffsetType <> HeightOffsetType.None Then
                Element.HeightOffset = parameter.BearingProperties.HightOffsetType
                ' With at most 12 unscaled tension bars, the height-offset type and width are
                ' written into the name. More bars always give a plain -SK name without the offset
                ' dimension.
                If (ElementTBperMeter <= 12) Then

                    Dim SK_Text As String = String.Empty
                    ' And binds tighter than Or here, so -SK is added for HP with an offset width
                    ' over 330 or for SP with an offset width over 290.
                    If HPSPType = "HP" And parameter.BearingProperties.HightOffsetWidth > 330.00001 Or HPSPType = "SP" And parameter.BearingProperties.HightOffsetWidth > 290.00001 Then
                        SK_Text = "-SK"
                    End If

                    Dim HighOffsetTypeText As String = ElementHeightOffsetType(parameter.BearingProperties.HightOffsetType)
                    ' The offset width is rounded to a whole number in the name.
                    Dim HighOffsetDimensionText As String = $"-{HighOffsetTypeText} {parameter.BearingProperties.HightOffsetWidth:0}"

                    Element.Type = $"HIT-{HPSPType} MVX-{ElementTB:00}{ElementCSB:00}-{Element.h / 10:0}-{parameter.l / 10:000}-{parameter.nomC + parameter.incTopCoverConstructive:0}{HighOffsetDimensionText}{ESType}{SK_Text}"
                Else
                    ' The same name without the offset dimension, always ending in -SK.
                    Element.Type = $"HIT-{HPSPType} MVX-{ElementTB:00}{ElementCSB:00}-{Element.h / 10:0}-{parameter.l / 10:000}-{parameter.nomC + parameter.incTopCoverConstructive:0}{ESType}-SK"
                End If
            Else
                ' Without a bearing or with offset type None, the name has no offset or -SK part.
                Element.Type = $"HIT-{HPSPType} MVX-{ElementTB:00}{ElementCSB:00}-{Element.h / 10:0}-{parameter.l / 10:000}-{parameter.nomC + parameter.incTopCoverConstructive:0}{ESType}"
            End If
        End Sub

#End Region

        ''' <summary>
        ''' Takes the first list entry unless its name has -SK. In that case the first entry without
        ''' -SK wins. If none exists and a height offset and data factory are present, the entry is
        ''' chosen by data-element bar counts instead.
        ''' </summary>
        Protected Overrides Sub SortAndSelect(ByRef SelElement As ISelectableHitElement(Of HIT.Contract.IHit2Element), ByVal parameter As Parameter)
            If SelElement.ElementList.Count > 0 Then
                ' The list is not sorted here, so without -SK the first added candidate is chosen.
                SelElement.Element = SelElement.ElementList(0)
                If SelElement.Element.Type.Contains("-SK") Then
                    ' Keeps insertion order and takes the earliest candidate without -SK.
                    Dim elementWithoutSk As HIT.Contract.IHit2Element = SelElement.ElementList.Where(Function(n) Not n.Type.Contains("-SK")).FirstOrDefault
                    If elementWithoutSk IsNot Nothing Then
                        SelElement.Element = elementWithoutSk
                    Else
                        ' The fallback needs a height offset other than None and a data factory,
                        ' because it ranks candidates by their data elements.
                        If parameter.BearingProperties IsNot Nothing AndAlso parameter.BearingProperties.HightOffsetType <> HeightOffsetType.None AndAlso Not ReferenceEquals(parameter.DataElementFactory, Nothing) Then
                            Dim Element As IHit2DataElement
                            Element = parameter.DataElementFactory.GetElement(SelElement.Element.Type)
                            If Element IsNot Nothing Then
                                ' Reordering happens only when the current choice has more than 12
                                ' tension bars in its data element.
                                If Element.Tensionbars > 12 Then
                                    ' Orders by tension bars, then compound shear brackets.
                                    ' Candidates without a data element get 99999 for both, so
                                    ' they sort last.
                                    Dim list As IEnumerable(Of HIT.Contract.IHit2Element) =
                                        SelElement.ElementList.OrderBy(Function(n)
                                                                           Element = parameter.DataElementFactory.GetElement(n.Type)
                                                                           If Element IsNot Nothing Then
                                                                               Return Element.Tensionbars
                                                                           Else
                                                                               Return 99999
                                                                           End If
                                                                       End Function).ThenBy(Function(n)
                                                                                                Element = parameter.DataElementFactory.GetElement(n.Type)
                                                                                                If Element IsNot Nothing Then
                                                                                                    Return Element.CompoundShearBrackets
                                                                                                Else
                                                                                                    Return 99999
                                                                                                End If
                                                                                            End Function)
                                    If list.Count > 0 Then
                                        SelElement.Element = list.First()
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                ' An empty list clears the caller's reference, because SelElement is ByRef.
                SelElement = Nothing
            End If
        End Sub

    End Class
End Namespace
