' Prints two parts of a calculation report for one geometry family: the characteristic loads with
' their partial safety factors, and the numbered list of load cases. PrintLoads reads a
' LoadsCase4To6 component and a PartialSafetyFactor_PL component and converts each value into the
' unit chosen by the measure-unit service before formatting it. PrintLoadCases builds the
' load-case list. The length and numbering of that list depend on the geometry case string and on
' whether an edge moment or extra line loads are present. Both methods write rows through
' _PageFrame onto the supplied Graphics. PrintLoads assigns locAppMeasureUnit, and the Case5
' branch of PrintLoadCases reads that field.
Imports SellaVia
Imports SellaVia.FEM
Imports SellaVia.Measurement
Imports HIT.Project
Imports HIT.Contract
Imports FentaVan.Extensions

<HitSpecificPrinting(1, "All", "CZ HIT2, CZ EC2 HIT2")>
Public Class SpecificPrinting_HIT2_CZ_Old
    Inherits SpecificPrinting_HIT2_DIN1045_1

    ''' <summary>
    ''' Hands the service provider to the base class. ServiceContainer is later used here to resolve
    ''' the measure-unit service and the view controller.
    ''' </summary>
    Public Sub New(serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    ''' <summary>
    ''' Writes a heading, then one row each for slab weight, live load, balustrade load, edge moment
    ''' and covering weight, then two rows per extra line load. Page is not read in this method. Pos
    ''' here is the inherited member, not a local.
    ''' </summary>
    Public Overrides Sub PrintLoads(g As Graphics, Page As Integer)

        With _PageFrame

            Dim locLoads4_6 As HIT.Project.LoadsCase4To6 = Pos.Loads.GetComponent(Of HIT.Project.LoadsCase4To6)()

            ' DirectCast throws InvalidCastException if the registered measure-unit service is not
            ' an IHitMeasurementService. The field set here stays on the instance and is read
            ' again by the Case5 branch of PrintLoadCases.
            locAppMeasureUnit = DirectCast(ServiceContainer.GetService(GetType(SellaVia.Common.IMeasureUnitService)), HIT.Project.IHitMeasurementService)
            Dim locPartialSafetyFactor As HIT.Project.PartialSafetyFactor_PL = Pos.Loads.GetComponent(Of HIT.Project.PartialSafetyFactor_PL)()

            .OutTextRow()
            .OutTextRowf(g, String.Format("</UNL/{0}/>", My.Resources.SpecificPrintingRes.LoadingCcharacteristicValues))
            .OutTextRow(g, My.Resources.SpecificPrintingRes.LoadsAccordingToNationalRegulations)
            ' Placeholder order is shared by the next rows. {6} is the label, {0} the tab stop,
            ' {1} the symbol with the index from TVName, {2} the value converted to the target
            ' unit and formatted by its EVarNameID, {3} the unit symbol, {4} the safety-factor
            ' symbol and {5} the factor. The tags are markup interpreted by OutTextRowf, so they
            ' must stay intact inside the format string.
            .OutTextRowf(g, String.Format("{6}</TAB/{0}/>{1} = {2} {3}, {4} = {5}",
                            _TabStop,
                            String.Format("{0}</BOT/{1}/>", TVName.getName("gPL"), TVName.getIndex("gPL")),
                            locAppMeasureUnit.ValueToStringWithFormat(locLoads4_6.gSlab(locAppMeasureUnit.DistributedloadUnit), EVarNameID.gSlab3),
                            locAppMeasureUnit.DistributedloadUnit.Symbol,
                            "</SYM/g/></BOT/F/>",
                            locPartialSafetyFactor.gSlab,
                            My.Resources.SpecificPrintingRes.SlabWeight))

            ' Live load uses the same distributed-load unit as slab weight but takes its factor
            ' from pSlab.
            .OutTextRowf(g, String.Format("{6}</TAB/{0}/>{1} = {2} {3}, {4} = {5}",
                        _TabStop,
                        String.Format("{0}</BOT/{1}/>", TVName.getName("p"), TVName.getIndex("p")),
                        locAppMeasureUnit.ValueToStringWithFormat(locLoads4_6.p(locAppMeasureUnit.DistributedloadUnit), EVarNameID.p3),
                        locAppMeasureUnit.DistributedloadUnit.Symbol,
                        "</SYM/g/></BOT/F/>",
                        locPartialSafetyFactor.pSlab,
                        My.Resources.SpecificPrintingRes.LiveLoad))

            ' The suffix is only filled for geometry cases Case2, Case3, Case5 and Case6 when the
            ' balustrade-surrounding flag is set. Every other case, Case4 included, prints the
            ' balustrade label without it.
            Dim Addstring As String = String.Empty
            Select Case Pos.Geometry.GeometryCase
                Case "Case2", "Case3", "Case5", "Case6"
                    ' Reads the flag from a fresh GetComponent call on the same load collection
                    ' that locLoads4_6 came from.
                    If CType(Pos.Loads.GetComponent(Of HIT.Project.LoadsCase4To6)(), HIT.Project.LoadsCase4To6).gBalSurrounding Then
                        Addstring = String.Format(" ({0})", My.Resources.SpecificPrintingRes.Circulating)
                    End If
            End Select

            ' The balustrade row has an extra placeholder, so {7} (label) is followed directly by
            ' {6} (the optional suffix) before the tab. Balustrade load is a line load, so
            ' LineloadUnit is used instead of DistributedloadUnit.
            .OutTextRowf(g, String.Format("{7}{6}</TAB/{0}/>{1} = {2} {3}, {4} = {5}",
                        _TabStop,
                        String.Format("{0}</BOT/{1}/>", TVName.getName("gGel"), TVName.getIndex("gGel")),
                        locAppMeasureUnit.ValueToStringWithFormat(locLoads4_6.gBal(locAppMeasureUnit.LineloadUnit), EVarNameID.gBal2),
                        locAppMeasureUnit.LineloadUnit.Symbol,
                        "</SYM/g/></BOT/F/>",
                        locPartialSafetyFactor.Balustrade,
                        Addstring,
                        My.Resources.SpecificPrintingRes.BalustradeLoad))

            ' The edge moment is converted to LineMomentUnit, so both its value and its symbol
            ' follow the user's moment unit.
            .OutTextRowf(g, String.Format("{6}</TAB/{0}/>{1} = {2} {3}, {4} = {5}",
                            _TabStop,
                            String.Format("{0}</BOT/{1}/>", TVName.getName("mR"), TVName.getIndex("mR")),
                            locAppMeasureUnit.ValueToStringWithFormat(locLoads4_6.mR(locAppMeasureUnit.LineMomentUnit), EVarNameID.mR2),
                            locAppMeasureUnit.LineMomentUnit.Symbol,
                            "</SYM/g/></BOT/F/>",
                            locPartialSafetyFactor.mR,
                            My.Resources.SpecificPrintingRes.EdgeMoment))

            ' The covering weight is printed under the symbol key "gBel", while its value comes
            ' from gCover and its factor from Cover.
            .OutTextRowf(g, String.Format("{6}</TAB/{0}/>{1} = {2} {3}, {4} = {5}",
                            _TabStop,
                            String.Format("{0}</BOT/{1}/>", TVName.getName("gBel"), TVName.getIndex("gBel")),
                            locAppMeasureUnit.ValueToStringWithFormat(locLoads4_6.gCover(locAppMeasureUnit.DistributedloadUnit), EVarNameID.gCover3),
                            locAppMeasureUnit.DistributedloadUnit.Symbol,
                            "</SYM/g/></BOT/F/>",
                            locPartialSafetyFactor.Cover,
                            My.Resources.SpecificPrintingRes.WeightOfCovering))

            ' The sub-heading appears only when at least one extra line load exists. With an empty
            ' list, no heading or rows are written.
            If locLoads4_6.ExtraLineLoadList.Count > 0 Then
                .OutTextRowf(g, String.Format(My.Resources.SpecificPrintingRes.AdditionalLineLoads), False)
                For ILoad As Integer = 0 To locLoads4_6.ExtraLineLoadList.Count - 1
                    ' The direction enum name is lower-cased and appended to the subscript after
                    ' the running letter i. The load's direction therefore appears in its symbol.
                    Dim lineLoadDirection As String = locLoads4_6.ExtraLineLoadList(ILoad).Direction.ToString().ToLower()
                    ' First row per extra line load: magnitude g in LineloadUnit and length l in
                    ' SlabLinearUnit. This row has no label placeholder, so it starts at the tab
                    ' stop.
                    .OutTextRowf(g, String.Format("</TAB/{0}/>{1} = {2} {3}, {4} = {5} {6}",
                                _TabStop,
                                String.Format("{0}</BOT/{1}i,{2}/>", TVName.getName("addLineLoad"), TVName.getIndex("addLineLoad"), lineLoadDirection),
                                locAppMeasureUnit.ValueToStringWithFormat(locLoads4_6.ExtraLineLoadList(ILoad).g(locAppMeasureUnit.LineloadUnit), EVarNameID.gAddLineLoad2),
                                locAppMeasureUnit.LineloadUnit.Symbol,
                                "l",
                                locAppMeasureUnit.ValueToStringWithFormat(locLoads4_6.ExtraLineLoadList(ILoad).l(locAppMeasureUnit.SlabLinearUnit), EVarNameID.lAddLineLoad2),
                                locAppMeasureUnit.SlabLinearUnit.Symbol))


                    ' Second row per extra line load: positions x and y reuse placeholder {3} as
                    ' the shared SlabLinearUnit symbol, followed by the ExLineLoads safety factor.
                    ' For x = 1.2 and y = 0.5 in metres, the row reads "x = 1.2 m, y = 0.5 m, γF =
                    ' factor", with the number formatting set by the EVarNameID values.
                    .OutTextRowf(g, String.Format("</TAB/{0}/>{1} = {2} {3}, {4} = {5} {3}, {6} = {7}",
                                   _TabStop,
                                   "x",
                                   locAppMeasureUnit.ValueToStringWithFormat(locLoads4_6.ExtraLineLoadList(ILoad).x(locAppMeasureUnit.SlabLinearUnit), EVarNameID.xAddLineLoad2),
                                   locAppMeasureUnit.SlabLinearUnit.Symbol,
                                   "y",
                                   locAppMeasureUnit.ValueToStringWithFormat(locLoads4_6.ExtraLineLoadList(ILoad).y(locAppMeasureUnit.SlabLinearUnit), EVarNameID.yAddLineLoad2),
                                   "</SYM/g/></BOT/F/>",
                                   locPartialSafetyFactor.ExLineLoads))

                Next

            End If

        End With

    End Sub

    ''' <summary>
    ''' Lists load cases as prefix plus number. The numbering is laid out per geometry case, and any
    ''' case string other than Case2 to Case6 prints only the heading. Pos is a local taken from the
    ''' view controller's model and cast with DirectCast, which throws if the model is not a
    ''' HitPosition.
    ''' </summary>
    Public Overrides Sub PrintLoadCases(g As Graphics, Page As Integer)

        With _PageFrame
            Dim Pos As HitPosition = DirectCast(Me.ServiceContainer.GetService(Of SellaVia.Common.IViewController).Model, HitPosition)


            .OutTextRow()
            .OutTextRowf(g, String.Format("</UNL/{0}/>", My.Resources.SpecificPrintingRes.LoadCases))

            ' Numbers are appended straight after this resource prefix, so each row reads as
            ' prefix1, prefix2 and so on.
            Dim LoadCaseName As String = My.Resources.SpecificPrintingRes.LoadCaseInitial
            Select Case Pos.Geometry.GeometryCase
                Case "Case2"

                    Dim LoadCase4_6 As LoadsCase4To6 = Pos.Loads.GetComponent(Of HIT.Project.LoadsCase4To6)()
                    ' Load case 1 gets "+AdditionalLineLoads" appended when any extra line load
                    ' has a permanent part g above NullTolerance in kN/m. Exit For makes sure the
                    ' suffix is added at most once.
                    Dim curLoadCaseName As String = String.Format("{0}1 = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.DeadLoadOfSlab)

                    For i As Integer = 0 To LoadCase4_6.ExtraLineLoadList.Count - 1
                        If System.Math.Abs(LoadCase4_6.ExtraLineLoadList.Item(i).g(Lineload.kN_m)) > NullTolerance Then
                            curLoadCaseName = curLoadCaseName & "+" & My.Resources.SpecificPrintingRes.AdditionalLineLoads
                            Exit For
                        End If
                    Next

                    .OutTextRow(g, curLoadCaseName)
                    .OutTextRow(g, String.Format("{0}2 = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.WeightOfCovering))
                    .OutTextRow(g, String.Format("{0}3 = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.BalustradeLoad))
                    .OutTextRow(g, String.Format("{0}4 = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.DistributedLiveLoad))

                    ' The edge-moment row is printed when |mR| in kNm/m exceeds NullTolerance or
                    ' when any extra line load exists, so a zero edge moment still gets a row in
                    ' the second situation. The extra-line-load row follows only if some live part
                    ' p exceeds NullTolerance. Example: one extra load with g = 2 and p = 0, and
                    ' mR = 0, gives a suffix on case 1, case 5 as edge moment, and no case 6.
                    If System.Math.Abs(LoadCase4_6.mR(LineMoment.kNm_m)) > NullTolerance _
                        Or LoadCase4_6.ExtraLineLoadList.Count > 0 Then
                        .OutTextRow(g, String.Format("{0}5 = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.EdgeMoment))
                        For i As Integer = 0 To LoadCase4_6.ExtraLineLoadList.Count - 1
                            If System.Math.Abs(LoadCase4_6.ExtraLineLoadList.Item(i).p(Lineload.kN_m)) > NullTolerance Then
                                .OutTextRow(g, String.Format("{0}6 = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.AdditionalLineLoads))
                                Exit For
                            End If
                        Next

                    End If

                ' Same as Case2 except that distributed live load occupies two cases, 4 and 5.
                ' This shifts the edge moment to 6 and the extra line loads to 7.
                Case "Case3"

                    Dim LoadCase4_6 As LoadsCase4To6 = Pos.Loads.GetComponent(Of HIT.Project.LoadsCase4To6)()
                    Dim curLoadCaseName As String = String.Format("{0}1 = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.DeadLoadOfSlab)

                    For i As Integer = 0 To LoadCase4_6.ExtraLineLoadList.Count - 1
                        If System.Math.Abs(LoadCase4_6.ExtraLineLoadList.Item(i).g(Lineload.kN_m)) > NullTolerance Then
                            curLoadCaseName = curLoadCaseName & "+" & My.Resources.SpecificPrintingRes.AdditionalLineLoads
                            Exit For
                        End If
                    Next

                    .OutTextRow(g, curLoadCaseName)
                    .OutTextRow(g, String.Format("{0}2 = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.WeightOfCovering))
                    .OutTextRow(g, String.Format("{0}3 = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.BalustradeLoad))
                    .OutTextRow(g, String.Format("{0}4 = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.DistributedLiveLoad))
                    .OutTextRow(g, String.Format("{0}5 = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.DistributedLiveLoad))

                    If System.Math.Abs(LoadCase4_6.mR(LineMoment.kNm_m)) > NullTolerance _
                        Or LoadCase4_6.ExtraLineLoadList.Count > 0 Then
                        .OutTextRow(g, String.Format("{0}6 = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.EdgeMoment))
                        For i As Integer = 0 To LoadCase4_6.ExtraLineLoadList.Count - 1
                            If System.Math.Abs(LoadCase4_6.ExtraLineLoadList.Item(i).p(Lineload.kN_m)) > NullTolerance Then
                                .OutTextRow(g, String.Format("{0}7 = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.AdditionalLineLoads))
                                Exit For
                            End If
                        Next

                    End If

                ' Prints exactly the same list and numbering as Case3.
                Case "Case4"
                    Dim LoadCase4_6 As LoadsCase4To6 = Pos.Loads.GetComponent(Of HIT.Project.LoadsCase4To6)()
                    Dim curLoadCaseName As String = String.Format("{0}1 = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.DeadLoadOfSlab)

                    For i As Integer = 0 To LoadCase4_6.ExtraLineLoadList.Count - 1
                        If System.Math.Abs(LoadCase4_6.ExtraLineLoadList.Item(i).g(Lineload.kN_m)) > NullTolerance Then
                            curLoadCaseName = curLoadCaseName & "+" & My.Resources.SpecificPrintingRes.AdditionalLineLoads
                            Exit For
                        End If
                    Next

                    .OutTextRow(g, curLoadCaseName)
                    .OutTextRow(g, String.Format("{0}2 = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.WeightOfCovering))
                    .OutTextRow(g, String.Format("{0}3 = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.BalustradeLoad))
                    .OutTextRow(g, String.Format("{0}4 = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.DistributedLiveLoad))
                    .OutTextRow(g, String.Format("{0}5 = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.DistributedLiveLoad))

                    If System.Math.Abs(LoadCase4_6.mR(LineMoment.kNm_m)) > NullTolerance _
                        Or LoadCase4_6.ExtraLineLoadList.Count > 0 Then
                        .OutTextRow(g, String.Format("{0}6 = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.EdgeMoment))
                        For i As Integer = 0 To LoadCase4_6.ExtraLineLoadList.Count - 1
                            If System.Math.Abs(LoadCase4_6.ExtraLineLoadList.Item(i).p(Lineload.kN_m)) > NullTolerance Then
                                .OutTextRow(g, String.Format("{0}7 = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.AdditionalLineLoads))
                                Exit For
                            End If
                        Next

                    End If

                ' Numbering here uses a running counter, because an optional third live-load case
                ' may be inserted and shift every later number.
                Case "Case5"
                    Dim LoadCase4_6 As LoadsCase4To6 = Pos.Loads.GetComponent(Of HIT.Project.LoadsCase4To6)()

                    Dim curLoadCaseName As String = String.Format("{0}1 = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.DeadLoadOfSlab)
                    Dim curLoadCase As Integer

                    For i As Integer = 0 To LoadCase4_6.ExtraLineLoadList.Count - 1
                        If System.Math.Abs(LoadCase4_6.ExtraLineLoadList.Item(i).g(Lineload.kN_m)) > NullTolerance Then
                            curLoadCaseName = curLoadCaseName & "+" & My.Resources.SpecificPrintingRes.AdditionalLineLoads
                            Exit For
                        End If
                    Next

                    .OutTextRow(g, curLoadCaseName)
                    .OutTextRow(g, String.Format("{0}2 = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.WeightOfCovering))
                    .OutTextRow(g, String.Format("{0}3 = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.BalustradeLoad))
                    curLoadCase = 4
                    .OutTextRow(g, String.Format("{0}{2} = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.DistributedLiveLoad, curLoadCase))
                    curLoadCase = curLoadCase + 1
                    .OutTextRow(g, String.Format("{0}{2} = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.DistributedLiveLoad, curLoadCase))
                    curLoadCase = curLoadCase + 1

                    ' The total load-case count from the FiniteElemente instance is reduced by one
                    ' for each optional trailing case. If what remains equals the next number (6),
                    ' a third distributed live-load case is printed. Example: maxLF = 8 with a
                    ' non-zero edge moment and extra line loads counted as live gives 6, so case 6
                    ' is live load, 7 edge moment and 8 extra line loads. maxLF = 7 under the same
                    ' conditions gives 5, so the edge moment becomes case 6.
                    Dim maxLoadIndex As Integer = FiniteElemente.GetInstance.maxLF

                    'Randmoment handling
                    If System.Math.Abs(LoadCase4_6.mR(locAppMeasureUnit.LineMomentUnit)) > 0.0001 Then
                        maxLoadIndex = maxLoadIndex - 1
                    End If

                    'Zusätzliche Linienlast handling
                    If IsExtraLineLoadListAsLiveLoad() Then
                        ' One slot is subtracted whenever IsExtraLineLoadListAsLiveLoad returns
                        ' True. The extra-line-load row further down is instead decided by the p
                        ' values of the list.
                        maxLoadIndex = maxLoadIndex - 1
                    End If

                    If maxLoadIndex = curLoadCase Then
                        .OutTextRow(g, String.Format("{0}{2} = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.DistributedLiveLoad, curLoadCase))
                        curLoadCase = curLoadCase + 1
                    End If

                    If System.Math.Abs(LoadCase4_6.mR(LineMoment.kNm_m)) > NullTolerance _
                            Or LoadCase4_6.ExtraLineLoadList.Count > 0 Then
                        ' The edge moment takes the current counter value, 6 or 7 depending on
                        ' whether the third live-load case was printed. The counter is then
                        ' advanced for the extra-line-load row.
                        .OutTextRow(g, String.Format("{0}{2} = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.EdgeMoment, curLoadCase))
                        curLoadCase = curLoadCase + 1

                        For i As Integer = 0 To LoadCase4_6.ExtraLineLoadList.Count - 1
                            If System.Math.Abs(LoadCase4_6.ExtraLineLoadList.Item(i).p(Lineload.kN_m)) > NullTolerance Then
                                ' The counter is not advanced after this row, because it is the
                                ' last case in the list.
                                .OutTextRow(g, String.Format("{0}{2} = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.AdditionalLineLoads, curLoadCase))
                                Exit For
                            End If
                        Next

                    End If

                ' Case 1 (with the optional "+AdditionalLineLoads" suffix) and case 2 both use the
                ' dead-load label, but only case 1 can carry the suffix. Covering takes 3 and 4,
                ' balustrade 5, live load 6 and 7, then the optional edge moment 8 and extra line
                ' loads 9 under the same conditions as Case2.
                Case "Case6"
                    Dim LoadCase4_6 As LoadsCase4To6 = Pos.Loads.GetComponent(Of HIT.Project.LoadsCase4To6)()
                    Dim curLoadCaseName As String = String.Format("{0}1 = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.DeadLoadOfSlab)

                    For i As Integer = 0 To LoadCase4_6.ExtraLineLoadList.Count - 1
                        If System.Math.Abs(LoadCase4_6.ExtraLineLoadList.Item(i).g(Lineload.kN_m)) > NullTolerance Then
                            curLoadCaseName = curLoadCaseName & "+" & My.Resources.SpecificPrintingRes.AdditionalLineLoads
                            Exit For
                        End If
                    Next

                    .OutTextRow(g, curLoadCaseName)
                    .OutTextRow(g, String.Format("{0}2 = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.DeadLoadOfSlab))
                    .OutTextRow(g, String.Format("{0}3 = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.WeightOfCovering))
                    .OutTextRow(g, String.Format("{0}4 = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.WeightOfCovering))
                    .OutTextRow(g, String.Format("{0}5 = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.BalustradeLoad))
                    .OutTextRow(g, String.Format("{0}6 = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.DistributedLiveLoad))
                    .OutTextRow(g, String.Format("{0}7 = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.DistributedLiveLoad))

                    If System.Math.Abs(LoadCase4_6.mR(LineMoment.kNm_m)) > NullTolerance _
                        Or LoadCase4_6.ExtraLineLoadList.Count > 0 Then
                        .OutTextRow(g, String.Format("{0}8 = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.EdgeMoment))
                        For i As Integer = 0 To LoadCase4_6.ExtraLineLoadList.Count - 1
                            If System.Math.Abs(LoadCase4_6.ExtraLineLoadList.Item(i).p(Lineload.kN_m)) > NullTolerance Then
                                .OutTextRow(g, String.Format("{0}9 = {1}", LoadCaseName, My.Resources.SpecificPrintingRes.AdditionalLineLoads))
                                Exit For
                            End If
                        Next
                    End If


            End Select
        End With
    End Sub

End Class
