' A Swedish HIT2 printout that reuses the DIN 1045-1 printing base and overrides two chapters.
' PrintLoads lists the position's characteristic loads with their partial safety factors and then
' passes any HIT-specific loads to PrintLoadsHit2. PrintLoadCases numbers the load cases for each
' geometry case and ends with load arrangement cases counted from the finite element case total.
' PrintLoadCases reads locAppMeasureUnit without setting it; PrintLoads is where this file assigns
' it. Both chapters write through the shared _PageFrame, and the hints chapter prints nothing.
Imports SellaVia.FEM
Imports HIT.Project
Imports HIT.Contract
Imports SellaVia.Common
Imports SellaVia.Measurement
Imports FentaVan.Extensions

Imports System.Drawing
Imports System.Drawing.Printing

<HitSpecificPrinting(1, "All", "SWE HIT2")>
Public Class SpecificPrinting_HIT2_SWE : Inherits SpecificPrinting_HIT2_DIN1045_1

    Public Sub New(serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

#Region "Chapters"

    ''' <summary>
    ''' Each row puts its label first, then a tab to _TabStop, the symbol, value, unit and partial
    ''' safety factor; "0.0##" shows 1.35 as 1.35 and 1 as 1.0.
    ''' </summary>
    Public Overrides Sub PrintLoads(g As Graphics, Page As Integer)

        Dim locPageFrame = _PageFrame
        Dim locLoad As LoadsCase4To6

        locLoad = Pos.Loads.GetComponent(Of LoadsCase4To6)()
        ' Stored in the field rather than a local, so PrintLoadCases can later convert mR with the
        ' same unit service.
        locAppMeasureUnit = ServiceContainer.GetService(GetType(IMeasureUnitService))
        ' Factor g goes with permanent rows and p with variable ones; the snow row takes its
        ' factor from the Swedish safety factor component instead.
        Dim locSf As PartialSafetyFactor_gp = Pos.Loads.GetComponent(Of PartialSafetyFactor_gp)()

#Region "Eigenlasten"
        locPageFrame.OutTextRow()
        locPageFrame.OutTextRowf(g, $"</UNL/{My.Resources.SpecificPrintingRes.LoadingCcharacteristicValues}/>")
        locPageFrame.OutTextRow(g, My.Resources.SpecificPrintingRes.LoadsAccordingToNationalRegulations)
        ' Values go through ValueToStringWithFormat keyed by a variable ID, while the load train
        ' rows below format with the unit's Format string directly.
        locPageFrame.OutTextRowf(g, String.Format("{6}</TAB/{0}/>{1} = {2} {3}, {4} = {5}", _TabStop, String.Format("{0}</BOT/{1}/>", TVName.getName("gPL"), TVName.getIndex("gPL")), locAppMeasureUnit.ValueToStringWithFormat(locLoad.gSlab(locAppMeasureUnit.DistributedloadUnit), EVarNameID.gSlab), locAppMeasureUnit.DistributedloadUnit.Symbol, "</SYM/g/></BOT/F/>", locSf.g.ToString("0.0##"), My.Resources.SpecificPrintingRes.SlabWeight))
        locPageFrame.OutTextRowf(g, String.Format("{6}</TAB/{0}/>{1} = {2} {3}, {4} = {5}", _TabStop, String.Format("{0}</BOT/{1}/>", TVName.getName("p"), TVName.getIndex("p")), locAppMeasureUnit.ValueToStringWithFormat(locLoad.p(locAppMeasureUnit.DistributedloadUnit), EVarNameID.p), locAppMeasureUnit.DistributedloadUnit.Symbol, "</SYM/g/></BOT/F/>", locSf.p.ToString("0.0##"), My.Resources.SpecificPrintingRes.LiveLoad))

        Dim locloadTrain As LoadTrain = Pos.Loads.GetComponent(Of LoadTrain)()

        ' The load train is optional; when present, q is printed with the live-load factor and its
        ' spacing a without any factor.
        If Not locloadTrain Is Nothing Then
            locPageFrame.OutTextRowf(g, String.Format("{6}</TAB/{0}/>{1} = {2} {3}, {4} = {5}", _TabStop, String.Format("{0}</BOT/{1} {2}/>", TVName.getName("qZug"), TVName.getIndex(""), ""), locloadTrain.q(locAppMeasureUnit.LineloadUnit).ToString(locAppMeasureUnit.Format(locAppMeasureUnit.LineloadUnit)), locAppMeasureUnit.LineloadUnit.Symbol, "</SYM/g/></BOT/F/>", locSf.p.ToString("0.0##"), My.Resources.SpecificPrintingRes.LoadArrangement))
            locPageFrame.OutTextRowf(g, String.Format("</TAB/{0}/>{1} = {2} {3}", _TabStop, TVName.getName("aZug"), locloadTrain.a(locAppMeasureUnit.SlabLinearUnit).ToString(locAppMeasureUnit.Format(locAppMeasureUnit.SlabLinearUnit)), locAppMeasureUnit.SlabLinearUnit.Symbol))
        End If

        Dim locSnow As SnowLoad = Pos.Loads.GetComponent(Of SnowLoad)()
        Dim locSfSWE As PartialSafetyFactor_SWE = Pos.Loads.GetComponent(Of PartialSafetyFactor_SWE)()
        ' s_k is printed as μ times s0 in the display unit, while Psi is evaluated from s0 in
        ' kN/m², so the combination factor does not change with the chosen unit.
        locPageFrame.OutTextRowf(g, String.Format("{6}</TAB/{0}/>{1}</BOT/k/> = {1}</BOT/0/>*</SYM/m/> = {2} {3}, {4} = {5}", _TabStop, TVName.getName("s"), (locSfSWE.MueSnow * locSnow.s0(locAppMeasureUnit.DistributedloadUnit)).ToString(locAppMeasureUnit.Format(locAppMeasureUnit.DistributedloadUnit)), locAppMeasureUnit.DistributedloadUnit.Symbol, "</SYM/Y/>", locSfSWE.Psi(locSnow.s0(Distributedload.kN_m2)).ToString("0.0##"), My.Resources.SpecificPrintingRes.SnowLoad))

        ' The suffix is added only for geometry cases 2, 3, 5 and 6 when gBalSurrounding is set;
        ' otherwise it stays empty and the row ends at the label.
        Dim circulating As String = String.Empty
        Select Case Pos.Geometry.GeometryCase
            Case "Case2", "Case3", "Case5", "Case6"
                Dim circ As LoadsCase4To6 = Pos.Loads.GetComponent(Of LoadsCase4To6)()
                If circ.gBalSurrounding Then
                    circulating = $" ({My.Resources.SpecificPrintingRes.Circulating})"
                End If
        End Select

        ' Placeholder 7 is the label and 6 the suffix, so the suffix follows the label directly,
        ' before the tab.
        locPageFrame.OutTextRowf(g, String.Format("{7}{6}</TAB/{0}/>{1} = {2} {3}, {4} = {5}", _TabStop, String.Format("{0}</BOT/{1}/>", TVName.getName("gGel"), TVName.getIndex("gGel")), locAppMeasureUnit.ValueToStringWithFormat(locLoad.gBal(locAppMeasureUnit.LineloadUnit), EVarNameID.gBal), locAppMeasureUnit.LineloadUnit.Symbol, "</SYM/g/></BOT/F/>", locSf.g.ToString("0.0##"), circulating, My.Resources.SpecificPrintingRes.BalustradeLoad))
        ' The edge moment is listed with the live-load factor p, not g.
        locPageFrame.OutTextRowf(g, String.Format("{6}</TAB/{0}/>{1} = {2} {3}, {4} = {5}", _TabStop, String.Format("{0}</BOT/{1}/>", TVName.getName("mR"), TVName.getIndex("mR")), locAppMeasureUnit.ValueToStringWithFormat(locLoad.mR(locAppMeasureUnit.LineMomentUnit), EVarNameID.mR), locAppMeasureUnit.LineMomentUnit.Symbol, "</SYM/g/></BOT/F/>", locSf.p.ToString("0.0##"), My.Resources.SpecificPrintingRes.EdgeMoment))
        locPageFrame.OutTextRowf(g, String.Format("{6}</TAB/{0}/>{1} = {2} {3}, {4} = {5}", _TabStop, String.Format("{0}</BOT/{1}/>", TVName.getName("gBel"), TVName.getIndex("gBel")), locAppMeasureUnit.ValueToStringWithFormat(locLoad.gCover(locAppMeasureUnit.DistributedloadUnit), EVarNameID.gCover), locAppMeasureUnit.DistributedloadUnit.Symbol, "</SYM/g/></BOT/F/>", locSf.g.ToString("0.0##"), My.Resources.SpecificPrintingRes.WeightOfCovering))

        ' Each extra line load gives two rows: first its value and length, then its position x, y
        ' with the permanent factor; the subscript carries a literal i plus the lowercased
        ' direction.
        If locLoad.ExtraLineLoadList.Count > 0 Then

            locPageFrame.OutTextRowf(g, String.Format(My.Resources.SpecificPrintingRes.AdditionalLineLoads), False)


            For i = 0 To locLoad.ExtraLineLoadList.Count - 1
                Dim dir = locLoad.ExtraLineLoadList(i).Direction.ToString().ToLower
                locPageFrame.OutTextRowf(g, String.Format("</TAB/{0}/>{1} = {2} {3}, {4} = {5} {6}", _TabStop, String.Format("{0}</BOT/{1}i,{2}/>", TVName.getName("addLineLoad"), TVName.getIndex("addLineLoad"), dir), locAppMeasureUnit.ValueToStringWithFormat(locLoad.ExtraLineLoadList(i).g(locAppMeasureUnit.LineloadUnit), EVarNameID.ExtraLineLoadG), locAppMeasureUnit.LineloadUnit.Symbol, "l", locAppMeasureUnit.ValueToStringWithFormat(locLoad.ExtraLineLoadList(i).l(locAppMeasureUnit.SlabLinearUnit), EVarNameID.ExtraLineLoadL), locAppMeasureUnit.SlabLinearUnit.Symbol))
                ' Placeholder 3 is reused for y, so both coordinates share the slab length unit.
                locPageFrame.OutTextRowf(g, String.Format("</TAB/{0}/>{1} = {2} {3}, {4} = {5} {3}, {6} = {7}", _TabStop, "x", locAppMeasureUnit.ValueToStringWithFormat(locLoad.ExtraLineLoadList(i).x(locAppMeasureUnit.SlabLinearUnit), EVarNameID.ExtraLineLoadX), locAppMeasureUnit.SlabLinearUnit.Symbol, "y", locAppMeasureUnit.ValueToStringWithFormat(locLoad.ExtraLineLoadList(i).y(locAppMeasureUnit.SlabLinearUnit), EVarNameID.ExtraLineLoadY), "</SYM/g/></BOT/F/>", locSf.g.ToString("0.0##")))
            Next
        End If


        ' Only the local reference is cleared; _PageFrame itself stays set.
        locPageFrame = Nothing


        ' HIT loads are optional and printed by PrintLoadsHit2 only when the component exists.
        Dim HitLoad = Pos.Loads.GetComponent(Of LoadsMassVAndVasM)
        If HitLoad IsNot Nothing Then
            PrintLoadsHit2(g, Page, HitLoad)
        End If

#End Region


    End Sub


    ''' <summary>
    ''' Each geometry case prints permanent cases first, then live cases, an optional edge moment
    ''' case, optional extra line loads as live load, and snow. counterLoadCase carries the next qk
    ''' number, so an omitted optional case moves every later case down by one.
    ''' </summary>
    Public Overrides Sub PrintLoadCases(g As Graphics, Page As Integer)

        Dim locPageFrame = _PageFrame
        ' The model comes from the view controller rather than from Pos and is used as a
        ' HitPosition.
        Dim locHitPos As HitPosition = ServiceContainer.GetService(Of IViewController)().Model


        locPageFrame.OutTextRow()
        locPageFrame.OutTextRowf(g, $"</UNL/{My.Resources.SpecificPrintingRes.LoadCases}/>")
        Dim qkStr = My.Resources.SpecificPrintingRes.LoadCaseInitial

        Select Case locHitPos.Geometry.GeometryCase

            ' Example: with a nonzero edge moment and live extra line loads, the list runs qk3
            ' edge moment, qk4 extra line loads, qk5 snow; with neither of them, snow is qk3.
            Case "Case2"
                Dim locLoad As LoadsCase4To6 = locHitPos.Loads.GetComponent(Of LoadsCase4To6)()
                Dim LoadCase1 As String = $"{qkStr}1 = {My.Resources.SpecificPrintingRes.DeadLoadOfSlab} + {My.Resources.SpecificPrintingRes.WeightOfCovering} + {My.Resources.SpecificPrintingRes.BalustradeLoad}"
                ' Extra line loads join qk1 whenever the list is non-empty;
                ' IsExtraLineLoadListAsLiveLoad decides separately whether they also get a case of
                ' their own.
                If locLoad.ExtraLineLoadList.Count > 0 Then LoadCase1 = LoadCase1 + "+" + My.Resources.SpecificPrintingRes.AdditionalLineLoads
                locPageFrame.OutTextRow(g, LoadCase1)
                locPageFrame.OutTextRow(g, $"{qkStr}2 = {My.Resources.SpecificPrintingRes.DistributedLiveLoad}")
                Dim counterLoadCase As Integer = 3
                ' The 0.0001 threshold is compared in the display line-moment unit, so what counts
                ' as zero depends on that unit.
                If Math.Abs(locLoad.mR(locAppMeasureUnit.LineMomentUnit)) > 0.0001 Then
                    locPageFrame.OutTextRow(g, $"{qkStr}{counterLoadCase} = {My.Resources.SpecificPrintingRes.EdgeMoment}")
                    counterLoadCase += 1
                End If
                If IsExtraLineLoadListAsLiveLoad() Then
                    locPageFrame.OutTextRow(g, $"{qkStr}{counterLoadCase} = {My.Resources.SpecificPrintingRes.AdditionalLineLoads}")
                    counterLoadCase += 1
                End If
                locPageFrame.OutTextRow(g, $"{qkStr}{counterLoadCase} = {My.Resources.SpecificPrintingRes.SnowLoad}")


            ' Case3 has two live-load cases and two snow cases, so snow takes counterLoadCase and
            ' counterLoadCase + 1.
            Case "Case3"
                Dim locLoad As LoadsCase4To6 = locHitPos.Loads.GetComponent(Of LoadsCase4To6)()
                Dim LoadCase1 As String = $"{qkStr}1 = {My.Resources.SpecificPrintingRes.DeadLoadOfSlab} + {My.Resources.SpecificPrintingRes.WeightOfCovering} + {My.Resources.SpecificPrintingRes.BalustradeLoad}"
                If locLoad.ExtraLineLoadList.Count > 0 Then LoadCase1 = LoadCase1 + " + " + My.Resources.SpecificPrintingRes.AdditionalLineLoads
                locPageFrame.OutTextRow(g, LoadCase1)
                locPageFrame.OutTextRow(g, $"{qkStr}2 = {My.Resources.SpecificPrintingRes.DistributedLiveLoad}")
                locPageFrame.OutTextRow(g, $"{qkStr}3 = {My.Resources.SpecificPrintingRes.DistributedLiveLoad}")
                Dim counterLoadCase As Integer = 4
                If Math.Abs(locLoad.mR(locAppMeasureUnit.LineMomentUnit)) > 0.0001 Then
                    ' The literal 4 equals counterLoadCase, which is 4 at this point.
                    locPageFrame.OutTextRow(g, $"{qkStr}4 = {My.Resources.SpecificPrintingRes.EdgeMoment}")
                    counterLoadCase += 1
                End If
                If IsExtraLineLoadListAsLiveLoad() Then
                    locPageFrame.OutTextRow(g, $"{qkStr}{counterLoadCase} = {My.Resources.SpecificPrintingRes.AdditionalLineLoads}")
                    counterLoadCase += 1
                End If
                locPageFrame.OutTextRow(g, $"{qkStr}{counterLoadCase} = {My.Resources.SpecificPrintingRes.SnowLoad}")
                locPageFrame.OutTextRow(g, $"{qkStr}{counterLoadCase + 1} = {My.Resources.SpecificPrintingRes.SnowLoad}")


            ' Case4 follows Case3 up to snow but prints a single snow case, and its load
            ' arrangement line below spans two numbers.
            Case "Case4"
                Dim locLoad As LoadsCase4To6 = locHitPos.Loads.GetComponent(Of LoadsCase4To6)()
                Dim LoadCase1 As String = $"{qkStr}1 = {My.Resources.SpecificPrintingRes.DeadLoadOfSlab} + {My.Resources.SpecificPrintingRes.WeightOfCovering} + {My.Resources.SpecificPrintingRes.BalustradeLoad}"

                If locLoad.ExtraLineLoadList.Count > 0 Then LoadCase1 = LoadCase1 + "+" + My.Resources.SpecificPrintingRes.AdditionalLineLoads


                locPageFrame.OutTextRow(g, LoadCase1)
                locPageFrame.OutTextRow(g, $"{qkStr}2 = {My.Resources.SpecificPrintingRes.DistributedLiveLoad}")
                locPageFrame.OutTextRow(g, $"{qkStr}3 = {My.Resources.SpecificPrintingRes.DistributedLiveLoad}")
                Dim counterLoadCase As Integer = 4
                If Math.Abs(locLoad.mR(locAppMeasureUnit.LineMomentUnit)) > 0.0001 Then
                    locPageFrame.OutTextRow(g, $"{qkStr}{counterLoadCase} = {My.Resources.SpecificPrintingRes.EdgeMoment}")
                    counterLoadCase += 1
                End If
                If IsExtraLineLoadListAsLiveLoad() Then
                    locPageFrame.OutTextRow(g, $"{qkStr}{counterLoadCase} = {My.Resources.SpecificPrintingRes.AdditionalLineLoads}")
                    counterLoadCase += 1
                End If
                locPageFrame.OutTextRow(g, $"{qkStr}{counterLoadCase} = {My.Resources.SpecificPrintingRes.SnowLoad}")

            ' Case5 numbers every case through counterLoadCase, because a third live-load case may
            ' be inserted before the edge moment.
            Case "Case5"
                Dim locLoad As LoadsCase4To6 = locHitPos.Loads.GetComponent(Of LoadsCase4To6)()
                Dim LoadCase1 As String = $"{qkStr}1 = {My.Resources.SpecificPrintingRes.DeadLoadOfSlab} + {My.Resources.SpecificPrintingRes.WeightOfCovering} + {My.Resources.SpecificPrintingRes.BalustradeLoad}"

                If locLoad.ExtraLineLoadList.Count > 0 Then LoadCase1 = LoadCase1 + "+" + My.Resources.SpecificPrintingRes.AdditionalLineLoads


                locPageFrame.OutTextRow(g, LoadCase1)
                Dim counterLoadCase As Integer = 2
                locPageFrame.OutTextRow(g, $"{qkStr}{counterLoadCase} = {My.Resources.SpecificPrintingRes.DistributedLiveLoad}")
                counterLoadCase += 1
                locPageFrame.OutTextRow(g, $"{qkStr}{counterLoadCase} = {My.Resources.SpecificPrintingRes.DistributedLiveLoad}")
                counterLoadCase += 1

                ' Case5 derives whether a third live-load case exists from the finite element
                ' case count, less its two load arrangement cases. Example: maxLF 8 with an
                ' edge moment and no live extra line loads gives 8 − 2 − 1 − 1 = 4, which
                ' equals the counter, so qk4 becomes a live-load case.
                Dim lastLoadCase As Integer = FiniteElemente.GetInstance().maxLF - 2
                If Math.Abs(locLoad.mR(locAppMeasureUnit.LineMomentUnit)) > 0.0001 Then lastLoadCase -= 1
                If IsExtraLineLoadListAsLiveLoad() Then lastLoadCase -= 1
                lastLoadCase -= 1 'Snow load

                ' When the two differ, no third live case is printed. Example: maxLF 7 with an
                ' edge moment and no live extra line loads gives 7 − 2 − 1 − 1 = 3, not 4, so the
                ' edge moment becomes qk4.
                If lastLoadCase = counterLoadCase Then
                    locPageFrame.OutTextRow(g, $"{qkStr}{counterLoadCase} = {My.Resources.SpecificPrintingRes.DistributedLiveLoad}")
                    counterLoadCase += 1
                End If


                If Math.Abs(locLoad.mR(locAppMeasureUnit.LineMomentUnit)) > 0.0001 Then
                    locPageFrame.OutTextRow(g, $"{qkStr}{counterLoadCase} = {My.Resources.SpecificPrintingRes.EdgeMoment}")
                    counterLoadCase += 1
                End If

                If IsExtraLineLoadListAsLiveLoad() Then
                    locPageFrame.OutTextRow(g, $"{qkStr}{counterLoadCase} = {My.Resources.SpecificPrintingRes.AdditionalLineLoads}")
                    counterLoadCase += 1
                End If
                locPageFrame.OutTextRow(g, $"{qkStr}{counterLoadCase} = {My.Resources.SpecificPrintingRes.SnowLoad}")

            ' Case6 has two permanent cases, qk1 without and qk2 with the balustrade load, then
            ' two live cases and, at the end, two snow cases.
            Case "Case6"
                Dim locLoad As LoadsCase4To6 = locHitPos.Loads.GetComponent(Of LoadsCase4To6)()
                Dim LoadCase1 As String = $"{qkStr}1 = {My.Resources.SpecificPrintingRes.DeadLoadOfSlab} + {My.Resources.SpecificPrintingRes.WeightOfCovering}"
                If locLoad.ExtraLineLoadList.Count > 0 Then LoadCase1 = LoadCase1 + " + " + My.Resources.SpecificPrintingRes.AdditionalLineLoads
                locPageFrame.OutTextRow(g, LoadCase1)

                LoadCase1 = $"{qkStr}2 = {My.Resources.SpecificPrintingRes.DeadLoadOfSlab} + {My.Resources.SpecificPrintingRes.WeightOfCovering} + {My.Resources.SpecificPrintingRes.BalustradeLoad}"
                If locLoad.ExtraLineLoadList.Count > 0 Then LoadCase1 = LoadCase1 + " + " + My.Resources.SpecificPrintingRes.AdditionalLineLoads
                locPageFrame.OutTextRow(g, LoadCase1)

                locPageFrame.OutTextRow(g, $"{qkStr}3 = {My.Resources.SpecificPrintingRes.DistributedLiveLoad}")
                locPageFrame.OutTextRow(g, $"{qkStr}4 = {My.Resources.SpecificPrintingRes.DistributedLiveLoad}")
                Dim counterLoadCase As Integer = 5
                If Math.Abs(locLoad.mR(locAppMeasureUnit.LineMomentUnit)) > 0.0001 Then
                    ' The literal 5 equals counterLoadCase at this point.
                    locPageFrame.OutTextRow(g, $"{qkStr}5 = {My.Resources.SpecificPrintingRes.EdgeMoment}")
                    counterLoadCase += 1
                End If
                If IsExtraLineLoadListAsLiveLoad() Then
                    locPageFrame.OutTextRow(g, $"{qkStr}{counterLoadCase} = {My.Resources.SpecificPrintingRes.AdditionalLineLoads}")
                    counterLoadCase += 1
                End If
                locPageFrame.OutTextRow(g, $"{qkStr}{counterLoadCase} = {My.Resources.SpecificPrintingRes.SnowLoad}")
                locPageFrame.OutTextRow(g, $"{qkStr}{counterLoadCase + 1} = {My.Resources.SpecificPrintingRes.SnowLoad}")


        End Select


        ' Load arrangement numbers are taken from the end of the finite element case count, not
        ' from counterLoadCase. Case4 and Case5 reserve two numbers, so maxLF 9 prints qk8 ...
        ' qk9; every other case reserves one, giving qk9.
        Dim count = FiniteElemente.GetInstance().maxLF
        Select Case locHitPos.Geometry.GeometryCase

            Case "Case4", "Case5"
                locPageFrame.OutTextRow(g, $"{qkStr}{count - 1} ... {qkStr}{count} = {My.Resources.SpecificPrintingRes.LoadArrangement}")

            Case Else
                locPageFrame.OutTextRow(g, $"{qkStr}{count} = {My.Resources.SpecificPrintingRes.LoadArrangement}")
        End Select

        locPageFrame = Nothing

    End Sub
#End Region

#Region "Hints"
    ''' <summary>
    ''' The empty body does not call MyBase, so no hints are printed for this variant.
    ''' </summary>
    Public Overrides Sub PrintAdditionalHints(g As Graphics, Page As Integer)

    End Sub
#End Region

End Class
