' Builds a ranked list of Hit2Element candidates from shear resistance records and picks one as
' the selected element. Each Create overload runs the same pipeline over one input kind. It takes
' the larger of V1 and V2 as the shear capacity, drops records by shear bar diameter and by
' divisibility of the bar counts for 500 and 250 lengths, and copies the forces and load factor
' in. It then composes the type code and looks up data by it. For angle-adjustable bearings it
' also checks a concrete edge failure beta. Survivors pass through SupportCustom and then
' SortAndSelect, which orders them and sets the selected element, or yields Nothing when none
' survive.
Imports SellaVia.Math
Imports HIT.Contract
Imports HIT.Data.Elements.Poco
Imports HIT.Project

Namespace Zvx
    Friend NotInheritable Class Factory
        Inherits AbstractSelectedElementFactory(Of Parameter)

        ''' <summary>
        ''' Created once in the constructor and reused for every beta computation in both Create
        ''' overloads.
        ''' </summary>
        Private resistanceCalculationHeightOffsetOD As ResistanceCalculationHeightOffsetOD_II

        Sub New(hit2ElementFactory As ISimpleFactory(Of IHit2Element), selectableElementFactory As ISimpleFactory(Of ISelectableHitElement(Of IHit2Element)), concreteEdgeFailureFactory As IConcreteEdgeFailureFactory)
            MyBase.New(hit2ElementFactory, selectableElementFactory, concreteEdgeFailureFactory)
            resistanceCalculationHeightOffsetOD = New ResistanceCalculationHeightOffsetOD_II()
        End Sub

        ''' <summary>
        ''' Returns Nothing when no record survives the filters, because SortAndSelect clears the
        ''' ByRef local in that case.
        ''' </summary>
        Public Overrides Function Create(elements As IEnumerable(Of Hit2Resistance), parameter As Parameter) As ISelectableHitElement
            Dim SelElement As ISelectableHitElement(Of IHit2Element) = m_selectableElementFactory.Create

            ' Walks the sequence by index, so ElementAt is called once per iteration on the same
            ' enumerable.
            For i = 0 To elements.Count - 1
                Dim hit2Resistance = elements.ElementAt(i)

                Dim hit2Element As Hit2Element = m_hit2ElementFactory.Create
                Dim v1Resistance = hit2Resistance.V1
                Dim v2Resistance = hit2Resistance.V2

                Dim resistence = v1Resistance
                ' Only positive shear capacity is offered and both moment capacities are zero; for
                ' example V1 = 40 and V2 = 55 gives allow_Vplus = 55.
                resistence = Math.Max(v1Resistance, v2Resistance)

                hit2Element.allow_Mplus = 0
                hit2Element.allow_Mminus = 0
                hit2Element.allow_Vplus = resistence

                hit2Element.h = parameter.h
                hit2Element.Length = parameter.l
                hit2Element.MainType = hit2Resistance.Height.Diameter.Properties.MainType

                hit2Element.Fallback = parameter.FallbackProvider(hit2Resistance)
                hit2Element.Is1_3VRdStatisfied = hit2Resistance.Is1_3VRdStatisfied

                Dim csb = hit2Resistance.Height.Diameter.Properties.CSB
                Dim sb = hit2Resistance.Height.Diameter.Properties.SB
                Dim qsd = hit2Resistance.Height.Diameter.QsD
                ' The 0.001 tolerance keeps diameters that are a hair under the minimum; with a
                ' minimum of 8, a value of 7.9995 is kept and 7.99 is skipped.
                If qsd < parameter.MinShearbarDiameter - 0.001 Then
                    Continue For
                End If

                ' At a length of 500 both bar counts must round to even numbers, and then they are
                ' halved; csb = 8 and sb = 6 become 4 and 3, while sb = 5 drops the record. The
                ' 500 and 250 branches cannot both apply.
                If Math.Abs(parameter.l - 500) < 0.001 Then
                    If hit2Resistance.Height.Diameter.ExcludedHalve OrElse
                        MathPlus.Round(Of Integer)(csb) Mod 2 <> 0 Or MathPlus.Round(Of Integer)(sb) Mod 2 <> 0 Then
                        'Eliminierung aller Ergebnisse 
                        Continue For
                    End If
                    csb = csb / 2
                    sb = sb / 2
                End If

                ' At a length of 250 both counts must round to multiples of 4, and then they are
                ' quartered; sb = 8 and csb = 12 become 2 and 3.
                If Math.Abs(parameter.l - 250) < 0.001 Then
                    If hit2Resistance.Height.Diameter.QuartersExcluded OrElse
                        MathPlus.Round(Of Integer)(csb) Mod 4 <> 0 Or MathPlus.Round(Of Integer)(sb) Mod 4 <> 0 Then
                        'Eliminierung aller Ergebnisse 
                        Continue For
                    End If
                    csb = csb / 4
                    sb = sb / 4
                End If

                If parameter.staticForces IsNot Nothing Then
                    ' Cloning gives every element its own forces object, so later changes to one
                    ' element do not reach the parameter or the other elements.
                    hit2Element.StaticForces = CType(parameter.staticForces.Clone(), IStaticForces)
                End If

                hit2Element.LoadFactor = parameter.loadFactor

                ' The ratios take line-load units (kN/m, kNm/m) or point-load units (kN, kNm)
                ' depending on the forces type; for any other type, or Nothing, they stay unset.
                If TypeOf parameter.staticForces Is IHit2StaticForcesLine Then
                    Dim lineForces As IHit2StaticForcesLine = CType(parameter.staticForces, IHit2StaticForcesLine)
                    hit2Element.Ved_Ratio = lineForces.maxV.Value(SellaVia.Measurement.Lineload.kN_m)
                    hit2Element.Med_Ratio = lineForces.maxM.Value(SellaVia.Measurement.LineMoment.kNm_m)
                ElseIf TypeOf parameter.staticForces Is IHit2StaticForcesPoint Then
                    Dim lineForces As IHit2StaticForcesPoint = CType(parameter.staticForces, IHit2StaticForcesPoint)
                    hit2Element.Ved_Ratio = lineForces.maxV.Value(SellaVia.Measurement.Pointload.kN)
                    hit2Element.Med_Ratio = lineForces.maxM.Value(SellaVia.Measurement.PointMoment.kNm)

                End If


                Dim insulatingWidth = hit2Resistance.Height.Diameter.Properties.InsulatingWidth.ToString
                Dim insulatingH As String = String.Empty

                ' The type code uses the reduced counts; for example h = 250, l = 1000, sb = 6,
                ' csb = 4 gives "-0604-25-100-30-" between the main type and the diameter name,
                ' and l = 500 gives "050" for the length part.
                hit2Element.Type = $"HIT-{insulatingWidth} {hit2Resistance.Height.Diameter.Properties.MainType}-{sb:00}{csb:00}-{hit2Element.h / 10:0}-{parameter.l / 10:000}-{30:0}-{parameter.ShearbarDiameterNameConvert(qsd)}{insulatingH}"

                'shear bar information
                If Not Object.ReferenceEquals(parameter.DataElementFactory, Nothing) Then
                    ' The lookup happens before any "-SK" suffix is appended, so the key never
                    ' carries that suffix.
                    hit2Element.Data = parameter.DataElementFactory.GetElement(hit2Element.Type)
                End If

                'Für winkelabhaningen Beanchbarkeitskrierium offset(n)
                If parameter IsNot Nothing AndAlso
                   parameter.BearingProperties IsNot Nothing AndAlso
                   parameter.BearingProperties.HightOffsetType <> HeightOffsetType.None AndAlso
                   qsd > 6.0001 Then
                    ' With any height offset, only diameters above 6 get the suffix, and
                    ' SortAndSelect uses it to prefer plain variants.
                    hit2Element.Type = hit2Element.Type + "-SK"
                End If


                'SpecialProperty support
                If parameter IsNot Nothing AndAlso
                   parameter.BearingProperties IsNot Nothing AndAlso
                   parameter.BearingProperties.HightOffsetType <> HeightOffsetType.None Then
                    hit2Element.HeightOffset = parameter.BearingProperties.HightOffsetType
                End If

                'active Bearing independent Zvx Optimization
                If hit2Element.utiliz_M < parameter.MaximumUtilization And hit2Element.utiliz_V < parameter.MaximumUtilization Then
                    If parameter IsNot Nothing AndAlso
                            parameter.BearingProperties IsNot Nothing AndAlso
                            parameter.BearingProperties.HightOffsetType = HeightOffsetType.BearingAngleAdjustable Then
                        Dim shearBarAngle As Double = parameter.AngleProvider.ShearBarAngle(hit2Element, qsd)
                        ' The beta uses the reduced csb converted with CInt; after a 500 or 250
                        ' reduction that value is already whole.
                        Dim beta As Double = Me.resistanceCalculationHeightOffsetOD.BetaZVX(parameter.ConcreteMin,
                                                                                            parameter.ConcreteSlab,
                                                                                            parameter.insulatingWidth,
                                                                                            parameter.l,
                                                                                            CInt(csb),
                                                                                            shearBarAngle,
                                                                                            parameter.q)
                        ' ConcreteEdgeFailure is set before the test. A beta equal to
                        ' MaximumUtilization passes, and a larger one drops the element before
                        ' SetArticleNumberWeight runs.
                        hit2Element.ConcreteEdgeFailure = m_concreteEdgeFailureFactory.Create(beta)
                        If beta > parameter.MaximumUtilization Then
                            Continue For
                        End If
                    End If
                    SelElement.ElementList.Add(hit2Element)
                End If
                ' Runs for each element that reached this point, whether it was added to the list
                ' or not.
                SetArticleNumberWeight(hit2Element)
            Next

            ' SupportCustom runs on the filled list before SortAndSelect orders it and sets the
            ' selected element.
            SupportCustom(SelElement, parameter)
            SortAndSelect(SelElement, parameter)
            Return SelElement
        End Function

        ''' <summary>
        ''' Same pipeline as the other overload, except that the fallback, the exclusion flags and
        ''' the 1/3 VRd flag come from the element, and the insulating width comes from the
        ''' parameter.
        ''' </summary>
        Public Overrides Function Create(elements As IEnumerable(Of IHitElementWithResistance), parameter As Parameter) As ISelectableHitElement

            Dim SelElement As ISelectableHitElement(Of IHit2Element) = m_selectableElementFactory.Create

            For Each element As IHitElementWithResistance In elements

                Dim hit2Element As Hit2Element = m_hit2ElementFactory.Create
                Dim v1Resistance = element.V1
                Dim v2Resistance = element.V2

                Dim resistence = v1Resistance
                resistence = Math.Max(v1Resistance, v2Resistance)

                hit2Element.allow_Mplus = 0
                hit2Element.allow_Mminus = 0
                hit2Element.allow_Vplus = resistence

                hit2Element.h = parameter.h
                hit2Element.Length = parameter.l
                hit2Element.MainType = element.MainType

                hit2Element.Fallback = element.FallbackResistance
                ' An element counts as satisfying the 1/3 VRd check exactly when its resistance is
                ' not a fallback one.
                hit2Element.Is1_3VRdStatisfied = Not element.IsFallbackResistance

                Dim sb = element.Sb
                Dim csb = element.Csb
                Dim qsd = element.ShearbarDiameter

                If qsd < parameter.MinShearbarDiameter - 0.001 Then
                    Continue For
                End If

                If Math.Abs(parameter.l - 500) < 0.001 Then
                    ' Exclude50 and Exclude25 play the roles that ExcludedHalve and
                    ' QuartersExcluded play for Hit2Resistance records.
                    If element.Exclude50 OrElse
                        MathPlus.Round(Of Integer)(csb) Mod 2 <> 0 Or MathPlus.Round(Of Integer)(sb) Mod 2 <> 0 Then
                        'Eliminierung aller Ergebnisse 
                        Continue For
                    End If
                    csb = csb / 2
                    sb = sb / 2
                End If

                If Math.Abs(parameter.l - 250) < 0.001 Then
                    If element.Exclude25 OrElse
                        MathPlus.Round(Of Integer)(csb) Mod 4 <> 0 Or MathPlus.Round(Of Integer)(sb) Mod 4 <> 0 Then
                        'Eliminierung aller Ergebnisse 
                        Continue For
                    End If
                    csb = csb / 4
                    sb = sb / 4
                End If

                If parameter.staticForces IsNot Nothing Then
                    hit2Element.StaticForces = CType(parameter.staticForces.Clone(), IStaticForces)
                End If

                hit2Element.LoadFactor = parameter.loadFactor

                If TypeOf parameter.staticForces Is IHit2StaticForcesLine Then
                    Dim lineForces As IHit2StaticForcesLine = CType(parameter.staticForces, IHit2StaticForcesLine)
                    hit2Element.Ved_Ratio = lineForces.maxV.Value(SellaVia.Measurement.Lineload.kN_m)
                    hit2Element.Med_Ratio = lineForces.maxM.Value(SellaVia.Measurement.LineMoment.kNm_m)
                ElseIf TypeOf parameter.staticForces Is IHit2StaticForcesPoint Then
                    Dim lineForces As IHit2StaticForcesPoint = CType(parameter.staticForces, IHit2StaticForcesPoint)
                    hit2Element.Ved_Ratio = lineForces.maxV.Value(SellaVia.Measurement.Pointload.kN)
                    hit2Element.Med_Ratio = lineForces.maxM.Value(SellaVia.Measurement.PointMoment.kNm)

                End If


                ' Unlike the other overload, the width in the type code is the same for every
                ' element of the call.
                Dim insulatingWidth = parameter.insulatingWidth.ToString
                Dim insulatingH As String = String.Empty

                hit2Element.Type = $"HIT-{insulatingWidth} {element.MainType}-{sb:00}{csb:00}-{hit2Element.h / 10:0}-{parameter.l / 10:000}-{30:0}-{parameter.ShearbarDiameterNameConvert(qsd)}{insulatingH}"


                'shear bar information
                If Not Object.ReferenceEquals(parameter.DataElementFactory, Nothing) Then
                    hit2Element.Data = parameter.DataElementFactory.GetElement(hit2Element.Type)
                End If

                'Für winkelabhaningen Beanchbarkeitskrierium offset(n)
                If parameter IsNot Nothing AndAlso
                   parameter.BearingProperties IsNot Nothing AndAlso
                   parameter.BearingProperties.HightOffsetType <> HeightOffsetType.None AndAlso
                   qsd > 6.0001 Then
                    hit2Element.Type = hit2Element.Type + "-SK"
                End If


                'SpecialProperty support
                If parameter IsNot Nothing AndAlso
                   parameter.BearingProperties IsNot Nothing AndAlso
                   parameter.BearingProperties.HightOffsetType <> HeightOffsetType.None Then
                    hit2Element.HeightOffset = parameter.BearingProperties.HightOffsetType
                End If

                'active Bearing independent Zvx Optimization
                If hit2Element.utiliz_M < parameter.MaximumUtilization And hit2Element.utiliz_V < parameter.MaximumUtilization Then
                    If parameter IsNot Nothing AndAlso
                            parameter.BearingProperties IsNot Nothing AndAlso
                            parameter.BearingProperties.HightOffsetType = HeightOffsetType.BearingAngleAdjustable Then
                        Dim shearBarAngle As Double = parameter.AngleProvider.ShearBarAngle(hit2Element, qsd)
                        Dim beta As Double = Me.resistanceCalculationHeightOffsetOD.BetaZVX(parameter.ConcreteMin,
                                                                                            parameter.ConcreteSlab,
                                                                                            parameter.insulatingWidth,
                                                                                            parameter.l,
                                                                                            CInt(csb),
                                                                                            shearBarAngle,
                                                                                            parameter.q)
                        hit2Element.ConcreteEdgeFailure = m_concreteEdgeFailureFactory.Create(beta)
                        If beta > parameter.MaximumUtilization Then
                            Continue For
                        End If
                    End If
                    SelElement.ElementList.Add(hit2Element)
                End If

                SetArticleNumberWeight(hit2Element)

            Next

            SupportCustom(SelElement, parameter)
            ' Because SelElement is passed ByRef, an empty list makes this method return Nothing.
            SortAndSelect(SelElement, parameter)

            Return SelElement
        End Function

        ''' <summary>
        ''' Splits the list into elements with and without compound shear brackets and sorts each by
        ''' allow_Vplus, then ShearbarDiameter, then Shearbars, all ascending. It rebuilds the list
        ''' with compound elements first and picks the first entry, falling back to the first entry
        ''' without "-SK". Every listed element must have Data set, because the sort reads it.
        ''' </summary>
        Protected Overrides Sub SortAndSelect(ByRef SelElement As ISelectableHitElement(Of IHit2Element), parameter As Parameter)
            If SelElement.ElementList.Count > 0 Then
                Dim normal_list = SelElement.ElementList.Where(Function(n) n.Data.CompoundShearBrackets = 0).OrderBy(Function(n) n.allow_Vplus).ThenBy(Function(n) n.Data.ShearbarDiameter).ThenBy(Function(n) n.Data.Shearbars).ToList
                Dim compound_list = SelElement.ElementList.Where(Function(n) n.Data.CompoundShearBrackets > 0).OrderBy(Function(n) n.allow_Vplus).ThenBy(Function(n) n.Data.ShearbarDiameter).ThenBy(Function(n) n.Data.Shearbars).ToList


                SelElement.ElementList.Clear()

                ' Union puts compound elements before normal ones and drops repeated references
                ' under default equality.
                For Each element In compound_list.Union(normal_list)
                    SelElement.ElementList.Add(element)
                Next

                ' If any compound element exists, the pick is the one with the lowest allow_Vplus;
                ' otherwise it is the lowest normal one.
                SelElement.Element = SelElement.ElementList(0)

                ' If the first entry is an "-SK" variant, the first plain entry in list order
                ' replaces it; if every entry is "-SK", the first entry stays.
                If SelElement.Element.Type.Contains("-SK") Then
                    Dim notSkIElement = SelElement.ElementList.Where(Function(n) Not n.Type.Contains("-SK")).FirstOrDefault
                    If Not notSkIElement Is Nothing Then
                        SelElement.Element = notSkIElement
                    End If
                End If
            Else
                ' The ByRef parameter makes the caller's variable Nothing, which is how Create
                ' reports that no element qualified.
                SelElement = Nothing
            End If
        End Sub

    End Class
End Namespace
