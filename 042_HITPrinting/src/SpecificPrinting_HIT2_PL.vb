' Prints the loads section and the load-case list for the "PL HIT2" printer and inherits all other
' behaviour from SpecificPrinting_HIT2_DIN1045_1. Both printing methods write rows through the
' inherited _PageFrame onto the given Graphics, using inline tags in the strings for underlining,
' tab stops, symbols and lowered indices. PrintLoads reads loads and PL partial safety factors
' from Pos and stores the measurement service in locAppMeasureUnit. PrintLoadCases reads that
' field in its Case5 branch without assigning it, so PrintLoads has to run first. PrintLoadCases
' takes its model from the view controller and numbers load cases according to the geometry case.
Imports FentaVan.Extensions
Imports SellaVia.Common
Imports SellaVia.FEM
Imports SellaVia.Measurement
Imports HIT.Contract
Imports HIT.Project

#Region "HIT2"
<HitSpecificPrinting(1, "All", "PL HIT2")> Public Class SpecificPrinting_HIT2_PL : Inherits SpecificPrinting_HIT2_DIN1045_1

    ''' <summary>
    ''' Passes the service provider to the base class; both printing methods later query
    ''' ServiceContainer for the measurement service and the view controller.
    ''' </summary>
    Public Sub New(ByVal serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    Public Overrides Sub PrintLoads(ByVal g As System.Drawing.Graphics, ByVal Page As Integer)
        With _PageFrame
            ' The loads component is always fetched as LoadsCase4To6, whatever the geometry case
            ' is.
            Dim lLoads As LoadsCase4To6 = Pos.Loads.GetComponent(Of LoadsCase4To6)()
            ' The object registered under IMeasureUnitService is cast to IHitMeasurementService,
            ' and CType throws InvalidCastException if it does not implement that interface. The
            ' result goes into the inherited field so that PrintLoadCases can reuse it later.
            locAppMeasureUnit = CType(ServiceContainer.GetService(GetType(SellaVia.Common.IMeasureUnitService)), IHitMeasurementService)
            ' The PL partial safety factors supply the factor printed at the end of each load row
            ' below.
            Dim partialSafteyFactor As PartialSafetyFactor_PL = Pos.Loads.GetComponent(Of PartialSafetyFactor_PL)()
            'Überschrift Lasten Gebrauchszustand
            .OutTextRow(False)
            ' After the underlined heading, each row follows one layout. It shows the label, then
            ' at the tab stop the TVName variable name with its index in the BOT tag. Next come
            ' the value, converted to the unit the service currently selects and formatted by its
            ' EVarNameID, then the unit symbol, and last the partial safety factor as symbol g
            ' with index F.
            .OutTextRowf(g, $"</UNL/{My.Resources.SpecificPrintingRes.LoadingCcharacteristicValues}/>")
            .OutTextRow(g, My.Resources.SpecificPrintingRes.LoadsAccordingToNationalRegulations)
            .OutTextRowf(g, $"{My.Resources.SpecificPrintingRes.SlabWeight}</TAB/{_TabStop}/>{TVName.getName("gPL")}</BOT/{TVName.getIndex("gPL")}/> = {locAppMeasureUnit.ValueToStringWithFormat(lLoads.gSlab(locAppMeasureUnit.DistributedloadUnit), EVarNameID.gSlab)} {locAppMeasureUnit.DistributedloadUnit.Symbol}, " & $"</SYM/g/></BOT/F/> = {partialSafteyFactor.gSlab}")

            .OutTextRowf(g, $"{My.Resources.SpecificPrintingRes.LiveLoad}</TAB/{_TabStop}/>{TVName.getName("p")}</BOT/{TVName.getIndex("p")}/> = {locAppMeasureUnit.ValueToStringWithFormat(lLoads.p(locAppMeasureUnit.DistributedloadUnit), EVarNameID.p)} {locAppMeasureUnit.DistributedloadUnit.Symbol}, " & $"</SYM/g/></BOT/F/> = {partialSafteyFactor.pSlab}")

            ' Only the four geometry cases listed here can mark the balustrade as running around.
            ' For example, Case3 with gBalSurrounding true appends the Circulating text in
            ' brackets to the balustrade label, while Case4 leaves the label plain.
            Dim extraText As String = String.Empty
            Select Case Me.Pos.Geometry.GeometryCase
                Case "Case2", "Case3", "Case5", "Case6"
                    Dim lLoad4To6 As LoadsCase4To6 = CType(Pos.Loads.GetComponent(Of LoadsCase4To6)(), LoadsCase4To6)
                    If lLoad4To6.gBalSurrounding Then
                        extraText = $" ({My.Resources.SpecificPrintingRes.Circulating})"
                    End If
            End Select
            ' The balustrade load is a line load, so it is converted and labelled with
            ' LineloadUnit instead of the distributed-load unit used for the slab, live and
            ' covering loads.
            .OutTextRowf(g, $"{My.Resources.SpecificPrintingRes.BalustradeLoad}{extraText}</TAB/{_TabStop}/>{TVName.getName("gGel")}</BOT/{TVName.getIndex("gGel")}/> = {locAppMeasureUnit.ValueToStringWithFormat(lLoads.gBal(locAppMeasureUnit.LineloadUnit), EVarNameID.gBal)} {locAppMeasureUnit.LineloadUnit.Symbol}, " & $"</SYM/g/></BOT/F/> = {partialSafteyFactor.Balustrade}")


            ' The edge moment uses the line-moment unit and its own factor mR from the PL factors.
            .OutTextRowf(g, $"{My.Resources.SpecificPrintingRes.EdgeMoment}</TAB/{_TabStop}/>{TVName.getName("mR")}</BOT/{TVName.getIndex("mR")}/> = {locAppMeasureUnit.ValueToStringWithFormat(lLoads.mR(locAppMeasureUnit.LineMomentUnit), EVarNameID.mR)} {locAppMeasureUnit.LineMomentUnit.Symbol}, " & $"</SYM/g/></BOT/F/> = {partialSafteyFactor.mR}")

            .OutTextRowf(g, $"{My.Resources.SpecificPrintingRes.WeightOfCovering}</TAB/{_TabStop}/>{TVName.getName("gBel")}</BOT/{TVName.getIndex("gBel")}/> = {locAppMeasureUnit.ValueToStringWithFormat(lLoads.gCover(locAppMeasureUnit.DistributedloadUnit), EVarNameID.gCover)} {locAppMeasureUnit.DistributedloadUnit.Symbol}, " & $"</SYM/g/></BOT/F/> = {partialSafteyFactor.Cover}")


            ' The sub-heading and rows appear only when extra line loads exist. Each load takes
            ' two rows: the first gives its magnitude and length, the second its x and y position
            ' and the shared ExLineLoads factor.
            If lLoads.ExtraLineLoadList.Count > 0 Then
                .OutTextRowf(g, String.Format(My.Resources.SpecificPrintingRes.AdditionalLineLoads), False)
                For i = 0 To lLoads.ExtraLineLoadList.Count - 1
                    ' The direction enum name is lower-cased and placed after a literal i in the
                    ' index. Every extra line load therefore shows the same index text except for
                    ' its direction.
                    Dim lDir As String = lLoads.ExtraLineLoadList(i).Direction.ToString.ToLower
                    .OutTextRowf(g, $"</TAB/{_TabStop}/>{TVName.getName("addLineLoad")}</BOT/{TVName.getIndex("addLineLoad")}i,{lDir}/>" &
                        $" = {locAppMeasureUnit.ValueToStringWithFormat(lLoads.ExtraLineLoadList(i).g(locAppMeasureUnit.LineloadUnit), EVarNameID.gLineEx)} {locAppMeasureUnit.LineloadUnit.Symbol}, " &
                        $"l = {locAppMeasureUnit.ValueToStringWithFormat(lLoads.ExtraLineLoadList(i).l(locAppMeasureUnit.SlabLinearUnit), EVarNameID.lEx)} {locAppMeasureUnit.SlabLinearUnit.Symbol}")

                    .OutTextRowf(g, $"</TAB/{_TabStop}/>x = {locAppMeasureUnit.ValueToStringWithFormat(lLoads.ExtraLineLoadList(i).x(locAppMeasureUnit.SlabLinearUnit), EVarNameID.xEx)} {locAppMeasureUnit.SlabLinearUnit.Symbol}, " & $"y = {locAppMeasureUnit.ValueToStringWithFormat(lLoads.ExtraLineLoadList(i).y(locAppMeasureUnit.SlabLinearUnit), EVarNameID.yEx)} {locAppMeasureUnit.SlabLinearUnit.Symbol}, " & $"</SYM/g/></BOT/F/> = {partialSafteyFactor.ExLineLoads}")
                Next i
            End If

        End With
    End Sub

    ''' <summary>
    ''' Lists load cases as the LoadCaseInitial prefix plus a number, with the numbering set by the
    ''' geometry case; a geometry case not matched below prints only the heading. In every branch,
    ''' case 1 is the slab dead load. It is extended by the additional line loads text when at least
    ''' one extra line load has a permanent part above NullTolerance in kN/m.
    ''' </summary>
    Public Overrides Sub PrintLoadCases(ByVal g As System.Drawing.Graphics, ByVal Page As Integer)

        With _PageFrame
            ' The model comes from the view controller rather than from Pos and is cast to
            ' HitPosition, so CType throws if the controller holds another model type.
            Dim lModel As HitPosition = CType(ServiceContainer.GetService(Of IViewController)().Model, HitPosition)
            .OutTextRow(False)
            .OutTextRowf(g, $"</UNL/{My.Resources.SpecificPrintingRes.LoadCases}/>")


            Dim n As String = My.Resources.SpecificPrintingRes.LoadCaseInitial
            Select Case lModel.Geometry.GeometryCase
                Case "Case2"

                    Dim lLoads4To6 As LoadsCase4To6 = CType(lModel.Loads.GetComponent(Of LoadsCase4To6)(), LoadsCase4To6)

                    Dim txt As String = $"{n}1 = {My.Resources.SpecificPrintingRes.DeadLoadOfSlab}"
                    For i = 0 To lLoads4To6.ExtraLineLoadList.Count - 1
                        ' Exit For appends the suffix at most once, however many line loads carry
                        ' a permanent part.
                        If Math.Abs(lLoads4To6.ExtraLineLoadList(i).g(Lineload.kN_m)) > NullTolerance Then
                            txt &= "+" & My.Resources.SpecificPrintingRes.AdditionalLineLoads
                            Exit For
                        End If
                    Next i
                    .OutTextRow(g, txt)
                    .OutTextRow(g, $"{n}2 = {My.Resources.SpecificPrintingRes.WeightOfCovering}")
                    .OutTextRow(g, $"{n}3 = {My.Resources.SpecificPrintingRes.BalustradeLoad}")
                    .OutTextRow(g, $"{n}4 = {My.Resources.SpecificPrintingRes.DistributedLiveLoad}")


                    ' The edge moment case is printed when mR is nonzero or when any extra line
                    ' load exists. With mR zero and one extra line load, case 5 is still labelled
                    ' edge moment. The additional line loads case follows only if some load has a
                    ' live part p above NullTolerance.
                    If Math.Abs(lLoads4To6.mR(LineMoment.kNm_m)) > NullTolerance Or lLoads4To6.ExtraLineLoadList.Count > 0 Then
                        .OutTextRow(g, $"{n}5 = {My.Resources.SpecificPrintingRes.EdgeMoment}")
                        For i = 0 To lLoads4To6.ExtraLineLoadList.Count - 1
                            If Math.Abs(lLoads4To6.ExtraLineLoadList(i).p(Lineload.kN_m)) > NullTolerance Then
                                .OutTextRow(g, $"{n}6 = {My.Resources.SpecificPrintingRes.AdditionalLineLoads}")
                                Exit For
                            End If
                        Next i
                    End If


                Case "Case3"
                    ' Case3 adds a second distributed live load case compared with Case2, which
                    ' shifts edge moment and additional line loads to numbers 6 and 7.
                    Dim lLoad7To9 As LoadsCase4To6 = CType(lModel.Loads.GetComponent(Of LoadsCase4To6)(), LoadsCase4To6)

                    Dim txt As String = $"{n}1 = {My.Resources.SpecificPrintingRes.DeadLoadOfSlab}"
                    For i = 0 To lLoad7To9.ExtraLineLoadList.Count - 1
                        If Math.Abs(lLoad7To9.ExtraLineLoadList(i).g(Lineload.kN_m)) > NullTolerance Then
                            txt &= "+" & My.Resources.SpecificPrintingRes.AdditionalLineLoads
                            Exit For
                        End If
                    Next i
                    .OutTextRow(g, txt)
                    .OutTextRow(g, $"{n}2 = {My.Resources.SpecificPrintingRes.WeightOfCovering}")
                    .OutTextRow(g, $"{n}3 = {My.Resources.SpecificPrintingRes.BalustradeLoad}")
                    .OutTextRow(g, $"{n}4 = {My.Resources.SpecificPrintingRes.DistributedLiveLoad}")
                    .OutTextRow(g, $"{n}5 = {My.Resources.SpecificPrintingRes.DistributedLiveLoad}")

                    If Math.Abs(lLoad7To9.mR(LineMoment.kNm_m)) > NullTolerance Or lLoad7To9.ExtraLineLoadList.Count > 0 Then
                        .OutTextRow(g, $"{n}6 = {My.Resources.SpecificPrintingRes.EdgeMoment}")
                        For i = 0 To lLoad7To9.ExtraLineLoadList.Count - 1
                            If Math.Abs(lLoad7To9.ExtraLineLoadList(i).p(Lineload.kN_m)) > NullTolerance Then
                                .OutTextRow(g, $"{n}7 = {My.Resources.SpecificPrintingRes.AdditionalLineLoads}")
                                Exit For
                            End If
                        Next i
                    End If

                ' This branch prints the same list as Case3.
                Case "Case4"

                    Dim lLoads4To6 As LoadsCase4To6 = CType(lModel.Loads.GetComponent(Of LoadsCase4To6)(), LoadsCase4To6)

                    Dim txt As String = $"{n}1 = {My.Resources.SpecificPrintingRes.DeadLoadOfSlab}"
                    For i = 0 To lLoads4To6.ExtraLineLoadList.Count - 1
                        If Math.Abs(lLoads4To6.ExtraLineLoadList(i).g(Lineload.kN_m)) > NullTolerance Then
                            txt &= "+" & My.Resources.SpecificPrintingRes.AdditionalLineLoads
                            Exit For
                        End If
                    Next i
                    .OutTextRow(g, txt)
                    .OutTextRow(g, $"{n}2 = {My.Resources.SpecificPrintingRes.WeightOfCovering}")
                    .OutTextRow(g, $"{n}3 = {My.Resources.SpecificPrintingRes.BalustradeLoad}")
                    .OutTextRow(g, $"{n}4 = {My.Resources.SpecificPrintingRes.DistributedLiveLoad}")
                    .OutTextRow(g, $"{n}5 = {My.Resources.SpecificPrintingRes.DistributedLiveLoad}")

                    If Math.Abs(lLoads4To6.mR(LineMoment.kNm_m)) > NullTolerance Or lLoads4To6.ExtraLineLoadList.Count > 0 Then
                        .OutTextRow(g, $"{n}6 = {My.Resources.SpecificPrintingRes.EdgeMoment}")
                        For i = 0 To lLoads4To6.ExtraLineLoadList.Count - 1
                            If Math.Abs(lLoads4To6.ExtraLineLoadList(i).p(Lineload.kN_m)) > NullTolerance Then
                                .OutTextRow(g, $"{n}7 = {My.Resources.SpecificPrintingRes.AdditionalLineLoads}")
                                Exit For
                            End If
                        Next i
                    End If

                Case "Case5"
                    Dim lLoads4To6 As LoadsCase4To6 = CType(lModel.Loads.GetComponent(Of LoadsCase4To6)(), LoadsCase4To6)

                    Dim txt As String = $"{n}1 = {My.Resources.SpecificPrintingRes.DeadLoadOfSlab}"
                    Dim lLoadCase As Integer
                    Dim lMaxLF As Integer
                    For i = 0 To lLoads4To6.ExtraLineLoadList.Count - 1
                        If Math.Abs(lLoads4To6.ExtraLineLoadList(i).g(Lineload.kN_m)) > NullTolerance Then
                            txt &= "+" & My.Resources.SpecificPrintingRes.AdditionalLineLoads
                            Exit For
                        End If
                    Next i
                    .OutTextRow(g, txt)
                    .OutTextRow(g, $"{n}2 = {My.Resources.SpecificPrintingRes.WeightOfCovering}")
                    .OutTextRow(g, $"{n}3 = {My.Resources.SpecificPrintingRes.BalustradeLoad}")
                    ' From here on, numbers come from a counter because a third live load case may
                    ' be inserted before the edge moment.
                    lLoadCase = 4
                    .OutTextRow(g, $"{n}{lLoadCase} = {My.Resources.SpecificPrintingRes.DistributedLiveLoad}")
                    lLoadCase += 1
                    .OutTextRow(g, $"{n}{lLoadCase} = {My.Resources.SpecificPrintingRes.DistributedLiveLoad}")
                    lLoadCase += 1
                    ' maxLF from the finite element instance is reduced by one for a nonzero edge
                    ' moment, and by one more when extra line loads count as live load. If what
                    ' remains equals the next number, a third live load case is printed. Example:
                    ' maxLF 8 with both conditions gives 8-1-1 = 6, equal to lLoadCase 6, so case
                    ' 6 is live load, case 7 edge moment and case 8 additional line loads. With
                    ' maxLF 7, the result 5 does not match, and the edge moment takes 6.
                    lMaxLF = FiniteElemente.GetInstance().maxLF

                    ' This test converts mR with locAppMeasureUnit and a fixed 0.0001 tolerance,
                    ' while the edge moment row below tests mR in kNm/m against NullTolerance.
                    If Math.Abs(lLoads4To6.mR(locAppMeasureUnit.LineMomentUnit)) > 0.0001 Then
                        lMaxLF = lMaxLF - 1
                    End If
                    If IsExtraLineLoadListAsLiveLoad() Then
                        lMaxLF = lMaxLF - 1
                    End If
                    If lMaxLF = lLoadCase Then
                        .OutTextRow(g, $"{n}{lLoadCase} = {My.Resources.SpecificPrintingRes.DistributedLiveLoad}")
                        lLoadCase += 1
                    End If


                    If Math.Abs(lLoads4To6.mR(LineMoment.kNm_m)) > NullTolerance Or lLoads4To6.ExtraLineLoadList.Count > 0 Then
                        .OutTextRow(g, $"{n}{lLoadCase} = {My.Resources.SpecificPrintingRes.EdgeMoment}")
                        lLoadCase += 1
                        For i = 0 To lLoads4To6.ExtraLineLoadList.Count - 1
                            If Math.Abs(lLoads4To6.ExtraLineLoadList(i).p(Lineload.kN_m)) > NullTolerance Then
                                ' The counter is not advanced after this row because it is the
                                ' last numbered entry.
                                .OutTextRow(g, $"{n}{lLoadCase} = {My.Resources.SpecificPrintingRes.AdditionalLineLoads}")
                                Exit For
                            End If
                        Next i
                    End If
                ' Case6 lists dead load and covering twice each, which puts the balustrade at 5,
                ' live loads at 6 and 7, edge moment at 8 and additional line loads at 9. The
                ' additional line loads suffix is still appended only to case 1.
                Case "Case6"

                    Dim lLoads4To6 As LoadsCase4To6 = CType(lModel.Loads.GetComponent(Of LoadsCase4To6)(), LoadsCase4To6)

                    Dim txt As String = $"{n}1 = {My.Resources.SpecificPrintingRes.DeadLoadOfSlab}"

                    For i = 0 To lLoads4To6.ExtraLineLoadList.Count - 1
                        If Math.Abs(lLoads4To6.ExtraLineLoadList(i).g(Lineload.kN_m)) > NullTolerance Then
                            txt &= "+" & My.Resources.SpecificPrintingRes.AdditionalLineLoads
                            Exit For
                        End If
                    Next i
                    .OutTextRow(g, txt)
                    .OutTextRow(g, $"{n}2 = {My.Resources.SpecificPrintingRes.DeadLoadOfSlab}")
                    .OutTextRow(g, $"{n}3 = {My.Resources.SpecificPrintingRes.WeightOfCovering}")
                    .OutTextRow(g, $"{n}4 = {My.Resources.SpecificPrintingRes.WeightOfCovering}")
                    .OutTextRow(g, $"{n}5 = {My.Resources.SpecificPrintingRes.BalustradeLoad}")
                    .OutTextRow(g, $"{n}6 = {My.Resources.SpecificPrintingRes.DistributedLiveLoad}")
                    .OutTextRow(g, $"{n}7 = {My.Resources.SpecificPrintingRes.DistributedLiveLoad}")

                    If Math.Abs(lLoads4To6.mR(LineMoment.kNm_m)) > NullTolerance Or
                        lLoads4To6.ExtraLineLoadList.Count > 0 Then
                        .OutTextRow(g, $"{n}8 = {My.Resources.SpecificPrintingRes.EdgeMoment}")
                        For i = 0 To lLoads4To6.ExtraLineLoadList.Count - 1
                            If Math.Abs(lLoads4To6.ExtraLineLoadList(i).p(Lineload.kN_m)) > NullTolerance Then
                                .OutTextRow(g, $"{n}9 = {My.Resources.SpecificPrintingRes.AdditionalLineLoads}")
                                Exit For
                            End If
                        Next i
                    End If

            End Select
        End With
    End Sub


    ''' <summary>
    ''' The override has an empty body and does not call the base implementation, so this method
    ''' prints nothing for this printer.
    ''' </summary>
    Public Overrides Sub PrintAdditionalHints(ByVal g As System.Drawing.Graphics, ByVal Page As Integer)

    End Sub


End Class
#End Region
