' Turns candidate resistance entries into Hit2Element objects, filters them, and picks a preferred
' one. Both Create overloads run the same pipeline on each input. An element is built from the
' injected factory and dropped if its shear bar diameter, the length divisibility rule or the
' utilisation checks fail. Survivors get a type designation, which is also used to look up their
' Data, and are added to the selectable element's ElementList. After the loop SupportCustom and
' then SortAndSelect run on that list. The overloads differ only in where they read main type, bar
' counts, exclusion flags, fallback and insulation text.
Imports HIT.Contract
Imports HIT.Data.Elements
Imports HIT.Data.Elements.Poco
Imports HIT.Data.Contracts
Imports SellaVia.Math

Namespace Zdx
Friend NotInheritable Class Factory
    Inherits AbstractSelectedElementFactory(Of Parameter)

    ''' <summary>
    ''' This calculator is created in the constructor and used for the OD height offset check,
    ''' instead of the calculator instance that Parameter also carries.
    ''' </summary>
    Private resistanceCalculationHeightOffsetOD As ResistanceCalculationHeightOffsetOD_II

    Public Sub New(hit2ElementFactory As ISimpleFactory(Of IHit2Element), selectableElementFactory As ISimpleFactory(Of ISelectableHitElement(Of HIT.Contract.IHit2Element)), concreteEdgeFailureFactory As IConcreteEdgeFailureFactory)
        MyBase.New(hit2ElementFactory, selectableElementFactory, concreteEdgeFailureFactory)
        resistanceCalculationHeightOffsetOD = New ResistanceCalculationHeightOffsetOD_II
    End Sub
    ''' <summary>
    ''' Postcondition: The list of hit2Elements is selected and sorted. 
    ''' SelElement.ElementList[0] will the preferred selected element. 
    ''' SelElement.Element = SelElement.ElementList[0]. If the list is empty, SelElement = Nothing.
    ''' </summary>
    Public Overrides Function Create(elements As IEnumerable(Of Hit2Resistance), parameter As Parameter) As ISelectableHitElement
        ' The summary's rule that Element equals ElementList[0] does not hold when the first entry
        ' carries "-SK" and an entry without it exists; SortAndSelect then picks that entry
        ' instead.
        Dim SelElement As ISelectableHitElement(Of HIT.Contract.IHit2Element)
        SelElement = m_selectableElementFactory.Create()

        ' Inputs are read by index through Count and ElementAt, so the sequence is walked again on
        ' each pass.
        For i As Integer = 0 To elements.Count - 1 Step 1
            Dim iElement = elements.ElementAt(i)
            Dim Element As Hit2Element = Me.m_hit2ElementFactory.Create

            ' Allowed positive shear takes V1 and allowed negative shear takes V2 unchanged, while
            ' both allowed moments are fixed at zero.
            Dim V_Min As Double = iElement.V1
            Dim V_Max As Double = iElement.V2

            Dim _Vplus As Double = V_Min
            Dim _Vminus As Double = V_Max

            With Element
                .allow_Mplus = 0.0
                .allow_Mminus = 0.0
                .allow_Vplus = _Vplus
                .allow_Vminus = _Vminus
                .h = parameter.h
                .Length = parameter.l
                .MainType = iElement.Height.Diameter.Properties.MainType
                .Fallback = parameter.FallbackProvider.Invoke(iElement)

                .Is1_3VRdStatisfied = iElement.Is1_3VRdStatisfied

                Dim Csb As Double = iElement.Height.Diameter.Properties.CSB 'Verbindungsbügel
                Dim Sb As Double = iElement.Height.Diameter.Properties.SB 'Schubbewehrung
                Dim Qsd As Double = iElement.Height.Diameter.QsD 'Bewehrungsdurchmesser
                Dim CsbInt = CType(Csb, Integer)  'Verbindungsbügel in Integer umwandeln
                Dim SbInt = CType(Sb, Integer)  'Schubbewehrung in Integer umwandeln
                ' The 0.001 tolerance keeps diameters that match the minimum up to rounding: with
                ' a minimum of 8, a diameter of 7.9995 is kept and 7.99 is dropped.
                If Qsd < parameter.MinShearbarDiameter - 0.001 Then Continue For

                ' At l = 500 the bar counts must round to even numbers and are halved. For
                ' example, Csb 8 and Sb 12 become 4 and 6, while Csb 7 skips the element. The
                ' halved values feed both the designation and BetaZVX.
                If Math.Abs(parameter.l - 500) < 0.001 Then
                    If iElement.Height.Diameter.ExcludedHalve Then Continue For
                    If MathPlus.Round(Of Integer)(Csb, 0) Mod 2 <> 0 Or MathPlus.Round(Of Integer)(Sb, 0) Mod 2 <> 0 Then Continue For
                    Csb = Csb / 2.0
                    Sb = Sb / 2.0
                End If
                ' At l = 250 both counts must be divisible by 4 and are quartered. For example,
                ' Csb 8 and Sb 12 become 2 and 3, while Csb 6 skips the element. Only one of the
                ' two length blocks can apply to a given l.
                If Math.Abs(parameter.l - 250) < 0.001 Then
                    If iElement.Height.Diameter.QuartersExcluded Then Continue For
                    If MathPlus.Round(Of Integer)(Csb, 0) Mod 4 <> 0 Or MathPlus.Round(Of Integer)(Sb, 0) Mod 4 <> 0 Then Continue For
                    Csb = Csb / 4.0
                    Sb = Sb / 4.0

                End If
                If Not IsNothing(parameter.staticForces) Then .StaticForces = parameter.staticForces.Clone
                .LoadFactor = parameter.loadFactor

                Dim InsulationText As String = iElement.Height.Diameter.Properties.InsulatingWidth.ToString()
                Dim TopCoverText As String = String.Empty
                ' Sb and Csb are padded to two digits and h and l are divided by 10. For example,
                ' width text 80, Sb 6, Csb 4, h 200 and l 500 give "HIT-80
                ' <MainType>-0604-20-050-30-" followed by the converted diameter name.
                ' TopCoverText is empty, so {7} adds nothing.
                .Type = String.Format("HIT-{0} {1}-{2:00}{3:00}-{4:0}-{5:000}-{6:0}-{8}{7}", InsulationText, iElement.Height.Diameter.Properties.MainType, Sb, Csb, .h / 10.0, parameter.l / 10.0, 30, TopCoverText, parameter.ShearbarDiameterNameConvert.Invoke(Qsd))
                If Not ReferenceEquals(parameter.DataElementFactory, Nothing) Then
                    ' The Data lookup happens before any "-SK" suffix is appended, so the key is
                    ' always the base designation.
                    Element.Data = parameter.DataElementFactory.GetElement(Element.Type)
                End If
                If Not IsNothing(parameter.BearingProperties) Then
                    If parameter.BearingProperties.HightOffsetType <> HeightOffsetType.none Then

                        ' The suffix is added only when a height offset is set and the diameter is
                        ' above 6. SortAndSelect later tries to avoid preferring suffixed
                        ' elements.
                        If Qsd > 6.0001 Then
                            Element.Type &= "-SK"
                        End If

                    End If
                End If

                If Not IsNothing(parameter.BearingProperties) Then
                    If parameter.BearingProperties.HightOffsetType <> HeightOffsetType.none Then
                        .HeightOffset = parameter.BearingProperties.HightOffsetType
                    End If
                End If

                ' An element enters the list only if both utilisations are strictly below
                ' MaximumUtilization. When the height offset is OD and v_max is positive, the
                ' concrete edge utilisation must additionally not exceed it.
                If .utiliz_M < parameter.MaximumUtilization And .utiliz_V < parameter.MaximumUtilization Then
                    'Auslastungskontrolle mit TragAuslastung in Abhängigkeit von v_max & Auftopfung (beta_zvx,0deg) 
                    If Not IsNothing(parameter.BearingProperties) AndAlso parameter.BearingProperties.HightOffsetType = HeightOffsetType.OD AndAlso parameter.v_max > 0.0 Then
                        Dim _alphaBeton As Double = parameter.AngleProvider.ShearBarAngle(Element, Qsd)
                        ' BetaZVX receives Csb after the halving or quartering above, so the check
                        ' uses the per-length count, not the raw one.
                        Dim tragAuslastung = resistanceCalculationHeightOffsetOD.BetaZVX(parameter.ConcreteMin, parameter.ConcreteSlab, parameter.insulatingWidth, parameter.l, Csb, _alphaBeton, parameter.v_max)
                        ' ConcreteEdgeFailure is assigned before the limit test, so it is set even
                        ' on elements that are then skipped.
                        Element.ConcreteEdgeFailure = m_concreteEdgeFailureFactory.Create(tragAuslastung)
                        If tragAuslastung > parameter.MaximumUtilization Then Continue For
                    End If
                    SelElement.ElementList.Add(Element)
                End If
                ' This runs for elements that passed the earlier filters even when the utilisation
                ' test kept them out of the list. Every Continue For path skips it.
                SetArticleNumberWeight(Element)
            End With
        Next

        ' SupportCustom runs before SortAndSelect, so any change it makes to ElementList is
        ' ordered together with the built elements.
        SupportCustom(SelElement, parameter)

        SortAndSelect(SelElement, parameter)
        Return SelElement
    End Function
    ''' <summary>
    ''' Postcondition: The list of hit2Elements is selected and sorted. 
    ''' SelElement.ElementList[0] will the preferred selected element. 
    ''' SelElement.Element = SelElement.ElementList[0]. If the list is empty, SelElement = Nothing.
    ''' </summary>
    Public Overrides Function Create(elements As IEnumerable(Of IHitElementWithResistance), parameter As Parameter) As ISelectableHitElement
        Dim SelElement As ISelectableHitElement(Of HIT.Contract.IHit2Element)
        SelElement = m_selectableElementFactory.Create()


        For Each iElement In elements
            Dim Element As Hit2Element = Me.m_hit2ElementFactory.Create

            Dim V_Min As Double = iElement.V1
            Dim V_Max As Double = iElement.V2

            Dim _Vplus As Double = V_Min
            Dim _Vminus As Double = V_Max

            With Element
                .allow_Mplus = 0.0
                .allow_Mminus = 0.0
                .allow_Vplus = _Vplus
                .allow_Vminus = _Vminus
                .h = parameter.h
                .Length = parameter.l
                ' Unlike the Hit2Resistance overload, main type and fallback come straight from
                ' the input, and Is1_3VRdStatisfied is the negation of IsFallbackResistance.
                .MainType = iElement.MainType
                .Fallback = iElement.FallbackResistance
                .Is1_3VRdStatisfied = Not iElement.IsFallbackResistance

                Dim Csb As Double = iElement.Csb 'Verbindungsbügel
                Dim Sb As Double = iElement.Sb 'Schubbewehrung
                Dim Qsd As Double = iElement.ShearbarDiameter 'Bewehrungsdurchmesser
                Dim CsbInt = CType(Csb, Integer)  'Verbindungsbügel in Integer umwandeln
                Dim SbInt = CType(Sb, Integer)  'Schubbewehrung in Integer umwandeln
                If Qsd < parameter.MinShearbarDiameter - 0.001 Then Continue For


                If Math.Abs(parameter.l - 500) < 0.001 Then
                    ' Exclude50 and Exclude25 play the role that ExcludedHalve and
                    ' QuartersExcluded play in the other overload.
                    If iElement.Exclude50 Then Continue For
                    If MathPlus.Round(Of Integer)(Csb, 0) Mod 2 <> 0 Or MathPlus.Round(Of Integer)(Sb, 0) Mod 2 <> 0 Then Continue For
                    Csb = Csb / 2.0
                    Sb = Sb / 2.0
                End If
                If Math.Abs(parameter.l - 250) < 0.001 Then
                    If iElement.Exclude25 Then Continue For
                    If MathPlus.Round(Of Integer)(Csb, 0) Mod 4 <> 0 Or MathPlus.Round(Of Integer)(Sb, 0) Mod 4 <> 0 Then Continue For
                    Csb = Csb / 4.0
                    Sb = Sb / 4.0

                End If
                If Not IsNothing(parameter.staticForces) Then .StaticForces = parameter.staticForces.Clone
                .LoadFactor = parameter.loadFactor

                ' The insulation text here comes from parameter.insulatingWidth, not from the
                ' element's own properties as in the other overload.
                Dim InsulationText As String = parameter.insulatingWidth.ToString()
                Dim TopCoverText As String = String.Empty
                .Type = String.Format("HIT-{0} {1}-{2:00}{3:00}-{4:0}-{5:000}-{6:0}-{8}{7}", InsulationText, iElement.MainType, Sb, Csb, .h / 10.0, parameter.l / 10.0, 30, TopCoverText, parameter.ShearbarDiameterNameConvert.Invoke(Qsd))

                If Not ReferenceEquals(parameter.DataElementFactory, Nothing) Then
                    Element.Data = parameter.DataElementFactory.GetElement(Element.Type)
                End If
                If Not IsNothing(parameter.BearingProperties) Then
                    If parameter.BearingProperties.HightOffsetType <> HeightOffsetType.none Then

                        If Qsd > 6.0001 Then
                            Element.Type &= "-SK"
                        End If

                    End If
                End If
                If Not IsNothing(parameter.BearingProperties) Then
                    If parameter.BearingProperties.HightOffsetType <> HeightOffsetType.none Then
                        .HeightOffset = parameter.BearingProperties.HightOffsetType
                    End If
                End If

                If .utiliz_M < parameter.MaximumUtilization And .utiliz_V < parameter.MaximumUtilization Then
                    'Auslastungskontrolle mit TragAuslastung in Abhängigkeit von v_max & Auftopfung (beta_zvx,0deg) 
                    If Not IsNothing(parameter.BearingProperties) AndAlso parameter.BearingProperties.HightOffsetType = HeightOffsetType.OD AndAlso parameter.v_max > 0.0 Then
                        Dim _alphaBeton As Double = parameter.AngleProvider.ShearBarAngle(Element, Qsd)
                        Dim tragAuslastung = resistanceCalculationHeightOffsetOD.BetaZVX(parameter.ConcreteMin, parameter.ConcreteSlab, parameter.insulatingWidth, parameter.l, Csb, _alphaBeton, parameter.v_max)
                        Element.ConcreteEdgeFailure = m_concreteEdgeFailureFactory.Create(tragAuslastung)
                        If tragAuslastung > parameter.MaximumUtilization Then Continue For
                    End If
                    SelElement.ElementList.Add(Element)
                End If
                SetArticleNumberWeight(Element)
            End With
        Next

        SupportCustom(SelElement, parameter)

        SortAndSelect(SelElement, parameter)
        Return SelElement
    End Function

    ''' <summary>
    ''' Orders the list and picks the preferred element. With an empty list it sets the ByRef
    ''' argument to Nothing, which Create then returns.
    ''' </summary>
    Protected Overrides Sub SortAndSelect(ByRef SelElement As ISelectableHitElement(Of HIT.Contract.IHit2Element), ByVal parameter As Parameter)
        If SelElement.ElementList.Count > 0 Then
            ' Each element's Data is read here, so every listed element needs Data set. Within
            ' each group the order is ascending allowed positive shear, then shear bar diameter,
            ' then number of shear bars.
            Dim withoutCompoundBrackets = (From n In SelElement.ElementList Where n.Data.CompoundShearBrackets = 0 Order By n.allow_Vplus, n.Data.ShearbarDiameter, n.Data.Shearbars).ToList
            Dim withCompoundBrackets = (From n In SelElement.ElementList Where n.Data.CompoundShearBrackets > 0 Order By n.allow_Vplus, n.Data.ShearbarDiameter, n.Data.Shearbars).ToList
            SelElement.ElementList.Clear()
            ' Union places all compound bracket elements before the others and drops duplicates
            ' while keeping the first occurrence.
            For Each Element As IHit2Element In withCompoundBrackets.Union(withoutCompoundBrackets)
                SelElement.ElementList.Add(Element)
            Next
            SelElement.Element = SelElement.ElementList.Item(0)
            ' A "-SK" element is preferred only when no element in the sorted list lacks the
            ' suffix. Otherwise the first one without it is chosen, even if it sits later in the
            ' list.
            If SelElement.Element.Type.Contains("-SK") Then
                Dim elementWithoutSk = (From n In SelElement.ElementList Where Not n.Type.Contains("-SK")).FirstOrDefault
                If Not IsNothing(elementWithoutSk) Then
                    SelElement.Element = elementWithoutSk
                End If
            End If

        Else
            SelElement = Nothing
        End If
    End Sub

End Class


End Namespace
