' Renders the structure-specific sections of a printed result report onto a SellaVia PageFrame:
' characteristic loads, load cases and combinations, slab precamber, building-physics figures and
' tables, site reinforcement text and quality marks. Callers assign PageFrame, TabStop, Position
' and Printingoptions first, then invoke the Print methods, each of which writes rows at the
' frame's current position and advances it. Services come from the injected IServiceProvider. The
' measurement service is kept in a shared field that PrintLoads and PrintPreCamper assign and
' PrintLoadCases reads. Page breaks go through NewPageIfAvailableSpaceIsTooSmall, after which
' callers re-read the frame's current Y. The table, wall and chart blocks fill their content only
' when the current row lies on the page being rendered.
Imports System.Drawing
Imports FentaVan.Extensions
Imports SellaVia.Measurement
Imports HIT.Contract
Imports HIT.Project


''' <summary>
''' Abstract base implementing ISpecificPrinting; the Overridable sections can be replaced per
''' structure type, while the building-physics helpers and layout utilities are shared from here.
''' </summary>
Public MustInherit Class SpecificPrintingBase
    Implements ISpecificPrinting

    ''' <summary>
    ''' Target of every With block below; each print method starts by touching this frame, so it
    ''' must be assigned through PageFrame before any print call or a NullReferenceException
    ''' follows.
    ''' </summary>
    Protected _PageFrame As SellaVia.PageFrame
    ''' <summary>
    ''' Column offset placed in the &lt;/TAB/n/&gt; markup so values line up after the left-hand
    ''' descriptions in PrintLoads and PrintPreCamper.
    ''' </summary>
    Protected _TabStop As Integer
    Protected dataBase As IHitDataBase
    ''' <summary>
    ''' Assigned in PrintLoads and PrintPreCamper from IMeasureUnitService cast to
    ''' IHitMeasurementService; PrintLoadCases reads it without assigning it, so one of those two
    ''' must have run before it.
    ''' </summary>
    Protected locAppMeasureUnit As HIT.Project.IHitMeasurementService
    ''' <summary>
    ''' Read only by PrintBuildingPhysics to decide whether that whole section is printed; it must
    ''' be set through Printingoptions beforehand.
    ''' </summary>
    Private _PrintingOptions As ResultPrintOption

    ''' <summary>
    ''' Position whose Loads and Geometry drive PrintLoads and IsExtraLineLoadListAsLiveLoad;
    ''' PrintLoadCases and PrintPreCamper take their model from IViewController instead.
    ''' </summary>
    Protected Pos As HIT.Project.HitPosition
    Protected Const NullTolerance As Double = 0.001
    Protected TVName As ITVName
    ''' <summary>
    ''' Services other than dataBase and TVName are looked up from this container at print time
    ''' rather than cached in fields.
    ''' </summary>
    Protected ReadOnly m_serviceContainer As IServiceProvider

    Public Sub New(ByVal serviceContainer As IServiceProvider)
        ' The container goes through ThrowIfNull before being stored; dataBase and TVName are then
        ' resolved once and kept for the object's lifetime, and every symbol row in the print
        ' methods depends on TVName.
        Me.m_serviceContainer = serviceContainer.ThrowIfNull("serviceContainer")
        Me.dataBase = Me.m_serviceContainer.GetService(Of IHitDataBase)
        Me.TVName = Me.m_serviceContainer.GetService(Of ITVName)
    End Sub

    Protected ReadOnly Property ServiceContainer As IServiceProvider
        Get
            Return Me.m_serviceContainer
        End Get
    End Property

    Public Property Printingoptions As ResultPrintOption
        Get
            Return _PrintingOptions
        End Get
        Set(value As ResultPrintOption)
            _PrintingOptions = value
        End Set
    End Property

    Public Property PageFrame As SellaVia.PageFrame Implements ISpecificPrinting.PageFrame
        Get
            Return _PageFrame
        End Get
        Set(ByVal value As SellaVia.PageFrame)
            _PageFrame = value
        End Set
    End Property

    Public Property TabStop As Integer Implements ISpecificPrinting.TabStop
        Get
            Return _TabStop
        End Get
        Set(ByVal value As Integer)
            _TabStop = value
        End Set
    End Property

    ''' <summary>
    ''' Get/Set the current position
    ''' </summary>
    Public Property Position As HIT.Project.HitPosition Implements ISpecificPrinting.Position
        Get
            Return Pos
        End Get
        Set(ByVal value As HIT.Project.HitPosition)
            Pos = value
        End Set
    End Property

    ''' <summary>
    ''' Prints the characteristic loading values: slab weight, live load, balustrade load, edge
    ''' moment and covering weight, one row each as description, tab, symbol = value unit, then the
    ''' partial safety factor symbol and value, followed by three rows for each additional line
    ''' load.
    ''' </summary>
    Public Overridable Sub PrintLoads(ByVal g As System.Drawing.Graphics, ByVal Page As Integer) Implements ISpecificPrinting.PrintLoads
        With _PageFrame
            ' Loads and safety factors come from Pos, so Position must be set before this runs.
            Dim locLoadsCase4To6 As LoadsCase4To6 = CType(Me.Pos.Loads.GetComponent(Of LoadsCase4To6)(), LoadsCase4To6)
            ' Stored in the field rather than a local because PrintLoadCases later reads
            ' locAppMeasureUnit for its edge-moment checks.
            locAppMeasureUnit = CType(FentaVan.Extensions.ServiceContainerExtensions.GetService(Of SellaVia.Common.IMeasureUnitService)(Me.ServiceContainer), HIT.Project.IHitMeasurementService)
            Dim locPartialSafetyFactor As PartialSafetyFactor_gp = CType(Me.Pos.Loads.GetComponent(Of PartialSafetyFactor_gp)(), PartialSafetyFactor_gp)
            .OutTextRow(False)
            ' The heading is wrapped in UNL markup that OutTextRowf interprets; the regulations
            ' line below goes through plain OutTextRow.
            .OutTextRowf(g, String.Format("</UNL/{0}/>", My.Resources.SpecificPrintingRes.LoadingCcharacteristicValues))
            .OutTextRow(g, My.Resources.SpecificPrintingRes.LoadsAccordingToNationalRegulations)
            ' Arguments: {6} description first, {0} tab column, {1} TVName name plus BOT-tagged
            ' index, {2} value formatted for EVarNameID.gPL in the distributed-load unit, {3} unit
            ' symbol, {4} factor symbol, {5} factor. "0.0##" prints 1.35 as "1.35", 1.5 as "1.5"
            ' and 1 as "1.0".
            .OutTextRowf(g, String.Format("{6}</TAB/{0}/>{1} = {2} {3}, {4} = {5}", _TabStop, String.Format("{0}</BOT/{1}/>", TVName.getName("gPL"), TVName.getIndex("gPL")), locAppMeasureUnit.ValueToStringWithFormat(locLoadsCase4To6.gSlab(locAppMeasureUnit.DistributedloadUnit), EVarNameID.gPL), locAppMeasureUnit.DistributedloadUnit.Symbol, "</SYM/g/></BOT/F/>", locPartialSafetyFactor.g.ToString("0.0##"), My.Resources.SpecificPrintingRes.SlabWeight))
            .OutTextRowf(g, String.Format("{6}</TAB/{0}/>{1} = {2} {3}, {4} = {5}", _TabStop, String.Format("{0}</BOT/{1}/>", TVName.getName("p"), TVName.getIndex("p")), locAppMeasureUnit.ValueToStringWithFormat(locLoadsCase4To6.p(locAppMeasureUnit.DistributedloadUnit), EVarNameID.p), locAppMeasureUnit.DistributedloadUnit.Symbol, "</SYM/g/></BOT/F/>", locPartialSafetyFactor.p.ToString("0.0##"), My.Resources.SpecificPrintingRes.LiveLoad))

            ' Suffix stays empty unless the geometry is Case2, Case3, Case5 or Case6 and
            ' gBalSurrounding is set; then it becomes the Circulating text in parentheses with a
            ' leading space.
            Dim strCirculation As String = String.Empty
            Select Case Me.Pos.Geometry.GeometryCase
                Case "Case2", "Case3", "Case5", "Case6"
                    If CType(Me.Pos.Loads.GetComponent(Of LoadsCase4To6)(), LoadsCase4To6).gBalSurrounding Then
                        strCirculation = String.Format(" ({0})", My.Resources.SpecificPrintingRes.Circulating)
                    End If
            End Select

            ' Here {7} is the balustrade description and {6} the circulation suffix, so the suffix
            ' follows the description before the tab; this row uses the line-load unit instead of
            ' the distributed-load unit.
            .OutTextRowf(g, String.Format("{7}{6}</TAB/{0}/>{1} = {2} {3}, {4} = {5}", _TabStop, String.Format("{0}</BOT/{1}/>", TVName.getName("gGel"), TVName.getIndex("gGel")), locAppMeasureUnit.ValueToStringWithFormat(locLoadsCase4To6.gBal(locAppMeasureUnit.LineloadUnit), EVarNameID.gGel), locAppMeasureUnit.LineloadUnit.Symbol, "</SYM/g/></BOT/F/>", locPartialSafetyFactor.g.ToString("0.0##"), strCirculation, My.Resources.SpecificPrintingRes.BalustradeLoad))
            ' The edge moment row takes the p factor, like the live load, while the slab,
            ' balustrade and covering rows take the g factor.
            .OutTextRowf(g, String.Format("{6}</TAB/{0}/>{1} = {2} {3}, {4} = {5}", _TabStop, String.Format("{0}</BOT/{1}/>", TVName.getName("mR"), TVName.getIndex("mR")), locAppMeasureUnit.ValueToStringWithFormat(locLoadsCase4To6.mR(locAppMeasureUnit.LineMomentUnit), EVarNameID.mR), locAppMeasureUnit.LineMomentUnit.Symbol, "</SYM/g/></BOT/F/>", locPartialSafetyFactor.p.ToString("0.0##"), My.Resources.SpecificPrintingRes.EdgeMoment))
            .OutTextRowf(g, String.Format("{6}</TAB/{0}/>{1} = {2} {3}, {4} = {5}", _TabStop, String.Format("{0}</BOT/{1}/>", TVName.getName("gBel"), TVName.getIndex("gBel")), locAppMeasureUnit.ValueToStringWithFormat(locLoadsCase4To6.gCover(locAppMeasureUnit.DistributedloadUnit), EVarNameID.gBel), locAppMeasureUnit.DistributedloadUnit.Symbol, "</SYM/g/></BOT/F/>", locPartialSafetyFactor.g.ToString("0.0##"), My.Resources.SpecificPrintingRes.WeightOfCovering))
            ' The extra-load block is printed only when the list is non-empty; each entry produces
            ' three rows.
            If locLoadsCase4To6.ExtraLineLoadList.Count > 0 Then
                .OutTextRowf(g, String.Format(My.Resources.SpecificPrintingRes.AdditionalLineLoads), False)
                For i As Integer = 0 To locLoadsCase4To6.ExtraLineLoadList.Count - 1 Step 1
                    ' The direction's ToString text in lower case is appended after a comma to the
                    ' subscript of both symbols, so each load's direction shows in its indices.
                    Dim direc As String = locLoadsCase4To6.ExtraLineLoadList(i).Direction.ToString.ToLower
                    .OutTextRowf(g, String.Format("</TAB/{0}/>{1} = {2} {3}, {4} = {5} {6}", _TabStop, String.Format("{0}</BOT/{1},{2}/>", TVName.getName("addLineLoad"), TVName.getIndex("addLineLoad"), direc), locAppMeasureUnit.ValueToStringWithFormat(locLoadsCase4To6.ExtraLineLoadList(i).g(locAppMeasureUnit.LineloadUnit), EVarNameID.gGelExtra), locAppMeasureUnit.LineloadUnit.Symbol, String.Format("{0}</BOT/{1},{2}/>", TVName.getName("addLineLoad_p"), TVName.getIndex("addLineLoad_p"), direc), locAppMeasureUnit.ValueToStringWithFormat(locLoadsCase4To6.ExtraLineLoadList(i).p(locAppMeasureUnit.LineloadUnit), EVarNameID.pExtra), locAppMeasureUnit.LineloadUnit.Symbol))
                    ' Second row: length l and position x, y in the slab linear unit; placeholder
                    ' {3} is reused so all three values share that unit symbol.
                    .OutTextRowf(g, String.Format("</TAB/{0}/>{1} = {2} {3}, {4} = {5} {3}, {6} = {7} {3}", _TabStop, "l", locAppMeasureUnit.ValueToStringWithFormat(locLoadsCase4To6.ExtraLineLoadList(i).l(locAppMeasureUnit.SlabLinearUnit), EVarNameID.lExtra), locAppMeasureUnit.SlabLinearUnit.Symbol, "x", locAppMeasureUnit.ValueToStringWithFormat(locLoadsCase4To6.ExtraLineLoadList(i).x(locAppMeasureUnit.SlabLinearUnit), EVarNameID.xExtra), "y", locAppMeasureUnit.ValueToStringWithFormat(locLoadsCase4To6.ExtraLineLoadList(i).y(locAppMeasureUnit.SlabLinearUnit), EVarNameID.yExtra)))
                    ' Third row: factor symbols subscripted with the TVName text for gExtra and
                    ' pExtra, falling back to "g" and "p" through GetTVNameOrDefault.
                    .OutTextRowf(g, String.Format("</TAB/{0}/>{1} = {2}, {3} = {4}", _TabStop, String.Format("</SYM/g/></BOT/F,{0}/>", GetTVNameOrDefault("gExtra", "g")), locPartialSafetyFactor.g.ToString("0.0##"), String.Format("</SYM/g/></BOT/F,{0}/>", GetTVNameOrDefault("pExtra", "p")), locPartialSafetyFactor.p.ToString("0.0##")))
                Next
            End If
        End With
    End Sub

    Protected Overridable Sub PrintLoadsHit2(g As Graphics, Page As Integer) Implements ISpecificPrinting.PrintLoadsHit2
        'Implemnted only for CWP
    End Sub

    ''' <summary>
    ''' Lists every combination rule held by the FEM bearing list, numbered from 1 after the
    ''' combination initial; it does not depend on Pos.
    ''' </summary>
    Public Overridable Sub PrintLoadCaseCombinations(ByVal g As System.Drawing.Graphics, ByVal Page As Integer) Implements ISpecificPrinting.PrintLoadCaseCombinations
        With _PageFrame
            .OutTextRow(False)
            .OutTextRowf(g, String.Format("</UNL/{0}/>", My.Resources.SpecificPrintingRes.LoadCaseCombinations))
            ' GetInstance returns a shared singleton, so the rules printed are whatever the FEM
            ' side currently holds.
            Dim locBearingList As SellaVia.FEM.FemBearingList = SellaVia.FEM.FemBearingList.GetInstance
            Dim initial As String = My.Resources.SpecificPrintingRes.LoadCaseInitial
            Dim initialCombi As String = My.Resources.SpecificPrintingRes.LoadCombinationInitial
            ' Rule i prints as number i + 1; every uppercase "L" in its formula becomes the
            ' load-case initial and every "?" becomes "+", so "L1?L2" with an initial of "Lx"
            ' reads "Lx1+Lx2".
            For i As Integer = 0 To locBearingList.CombinationRules.Count - 1 Step 1
                .OutTextRow(g, String.Format("{0}{1} = {2}", initialCombi, i + 1, locBearingList.CombinationRules.Item(i).Formular.Replace("L", initial).Replace("?", "+")))
            Next
        End With
    End Sub

    ''' <summary>
    ''' Numbers the load cases for the current geometry; optional cases (edge moment, extra line
    ''' loads carrying live load) take the next free number from a running counter. Geometry values
    ''' other than Case2 to Case6 print only the heading.
    ''' </summary>
    Public Overridable Sub PrintLoadCases(ByVal g As System.Drawing.Graphics, ByVal Page As Integer) Implements ISpecificPrinting.PrintLoadCases
        With _PageFrame
            ' The model comes from IViewController, not from Pos, and is cast to HitPosition.
            Dim modelPos As HitPosition = CType(FentaVan.Extensions.ServiceContainerExtensions.GetService(Of SellaVia.Common.IViewController)(Me.ServiceContainer).Model, HitPosition)
            .OutTextRow(False)
            .OutTextRowf(g, String.Format("</UNL/{0}/>", My.Resources.SpecificPrintingRes.LoadCases))
            Dim strINITIAL As String = My.Resources.SpecificPrintingRes.LoadCaseInitial
            Select Case modelPos.Geometry.GeometryCase
                ' Case2: case 1 is slab dead load + covering + balustrade (plus extra line loads
                ' when any exist), case 2 the distributed live load; with both optional cases
                ' present, 3 is the edge moment and 4 the extra loads, with only the extra loads
                ' they take 3.
                Case "Case2"
                    Dim LCase2 As HIT.Project.LoadsCase4To6 = CType(modelPos.Loads.GetComponent(Of LoadsCase4To6)(), LoadsCase4To6)
                    Dim Case2Text As String = String.Format("{0}1 = {1} + {2} + {3}", strINITIAL, My.Resources.SpecificPrintingRes.DeadLoadOfSlab, My.Resources.SpecificPrintingRes.WeightOfCovering, My.Resources.SpecificPrintingRes.BalustradeLoad)
                    If LCase2.ExtraLineLoadList.Count > 0 Then
                        Case2Text &= "+" & My.Resources.SpecificPrintingRes.AdditionalLineLoads
                    End If
                    .OutTextRow(g, Case2Text)
                    .OutTextRow(g, String.Format("{0}2 = {1}", strINITIAL, My.Resources.SpecificPrintingRes.DistributedLiveLoad))
                    Dim count As Integer = 3
                    ' The edge moment becomes its own case only when |mR| exceeds 0.0001 in the
                    ' line-moment unit; this reads locAppMeasureUnit, which PrintLoads or
                    ' PrintPreCamper must already have assigned.
                    If Math.Abs(LCase2.mR(locAppMeasureUnit.LineMomentUnit)) > 0.0001 Then
                        .OutTextRow(g, String.Format("{0}{2} = {1}", strINITIAL, My.Resources.SpecificPrintingRes.EdgeMoment, count))
                        count += 1
                    End If
                    ' Decided from the extra line loads on Pos, not on modelPos; see
                    ' IsExtraLineLoadListAsLiveLoad.
                    If IsExtraLineLoadListAsLiveLoad() Then
                        .OutTextRow(g, String.Format("{0}{2} = {1}", strINITIAL, My.Resources.SpecificPrintingRes.AdditionalLineLoads, count))
                        count += 1
                    End If
                ' Case3 lists two distributed live-load cases (2 and 3), so the optional cases
                ' start at 4.
                Case "Case3"
                    Dim LCase3 As HIT.Project.LoadsCase4To6 = CType(modelPos.Loads.GetComponent(Of LoadsCase4To6)(), LoadsCase4To6)
                    Dim Case3Text As String = String.Format("{0}1 = {1} + {2} + {3}", strINITIAL, My.Resources.SpecificPrintingRes.DeadLoadOfSlab, My.Resources.SpecificPrintingRes.WeightOfCovering, My.Resources.SpecificPrintingRes.BalustradeLoad)
                    If LCase3.ExtraLineLoadList.Count > 0 Then
                        Case3Text = Case3Text & "+" & My.Resources.SpecificPrintingRes.AdditionalLineLoads
                    End If
                    .OutTextRow(g, Case3Text)
                    .OutTextRow(g, String.Format("{0}2 = {1}", strINITIAL, My.Resources.SpecificPrintingRes.DistributedLiveLoad))
                    .OutTextRow(g, String.Format("{0}3 = {1}", strINITIAL, My.Resources.SpecificPrintingRes.DistributedLiveLoad))
                    Dim count As Integer = 4
                    If Math.Abs(LCase3.mR(locAppMeasureUnit.LineMomentUnit)) > 0.0001 Then
                        .OutTextRow(g, String.Format("{0}4 = {1}", strINITIAL, My.Resources.SpecificPrintingRes.EdgeMoment))
                        count += 1
                    End If
                    If IsExtraLineLoadListAsLiveLoad() Then
                        .OutTextRow(g, String.Format("{0}{2} = {1}", strINITIAL, My.Resources.SpecificPrintingRes.AdditionalLineLoads, count))
                        count += 1
                    End If
                ' Case4 prints the same sequence as Case3, two live-load cases then optional cases
                ' from 4, but numbers every row from the counter.
                Case "Case4"
                    Dim LCase4 As HIT.Project.LoadsCase4To6 = CType(modelPos.Loads.GetComponent(Of LoadsCase4To6)(), LoadsCase4To6)
                    Dim Case4Text As String = String.Format("{0}1 = {1} + {2} + {3}", strINITIAL, My.Resources.SpecificPrintingRes.DeadLoadOfSlab, My.Resources.SpecificPrintingRes.WeightOfCovering, My.Resources.SpecificPrintingRes.BalustradeLoad)
                    If LCase4.ExtraLineLoadList.Count > 0 Then
                        Case4Text = Case4Text & "+" & My.Resources.SpecificPrintingRes.AdditionalLineLoads
                    End If
                    .OutTextRow(g, Case4Text)
                    Dim count As Integer = 2
                    .OutTextRow(g, String.Format("{0}{2} = {1}", strINITIAL, My.Resources.SpecificPrintingRes.DistributedLiveLoad, count))
                    count += 1
                    .OutTextRow(g, String.Format("{0}{2} = {1}", strINITIAL, My.Resources.SpecificPrintingRes.DistributedLiveLoad, count))
                    count += 1
                    If Math.Abs(LCase4.mR(locAppMeasureUnit.LineMomentUnit)) > 0.0001 Then
                        .OutTextRow(g, String.Format("{0}{2} = {1}", strINITIAL, My.Resources.SpecificPrintingRes.EdgeMoment, count))
                        count += 1
                    End If
                    If IsExtraLineLoadListAsLiveLoad() Then
                        .OutTextRow(g, String.Format("{0}{2} = {1}", strINITIAL, My.Resources.SpecificPrintingRes.AdditionalLineLoads, count))
                        count += 1
                    End If
                ' Case5 starts like Case4 but may add a third distributed live-load case, decided
                ' from the number of load cases the FEM solver holds.
                Case "Case5"
                    Dim LCase5 As HIT.Project.LoadsCase4To6 = CType(modelPos.Loads.GetComponent(Of LoadsCase4To6)(), LoadsCase4To6)
                    Dim Case5Text As String = String.Format("{0}1 = {1} + {2} + {3}", strINITIAL, My.Resources.SpecificPrintingRes.DeadLoadOfSlab, My.Resources.SpecificPrintingRes.WeightOfCovering, My.Resources.SpecificPrintingRes.BalustradeLoad)
                    If LCase5.ExtraLineLoadList.Count > 0 Then
                        Case5Text = Case5Text & "+" & My.Resources.SpecificPrintingRes.AdditionalLineLoads
                    End If
                    .OutTextRow(g, Case5Text)
                    Dim count As Integer = 2
                    .OutTextRow(g, String.Format("{0}{2} = {1}", strINITIAL, My.Resources.SpecificPrintingRes.DistributedLiveLoad, count))
                    count += 1
                    .OutTextRow(g, String.Format("{0}{2} = {1}", strINITIAL, My.Resources.SpecificPrintingRes.DistributedLiveLoad, count))
                    count += 1

                    ' maxLF is reduced by one for each optional case that follows; if the
                    ' remainder equals the counter (4), a third live load is printed. Example:
                    ' maxLF 6 with an edge moment and live extra loads gives 6 - 1 - 1 = 4, so 4
                    ' is the live load, 5 the edge moment, 6 the extra loads; maxLF 5 gives 3, so
                    ' the edge moment takes 4.
                    Dim numberOfLoadCasesInt As Integer = SellaVia.FEM.FiniteElemente.GetInstance.maxLF

                    If Math.Abs(LCase5.mR(locAppMeasureUnit.LineMomentUnit)) > 0.0001 Then
                        numberOfLoadCasesInt -= 1
                    End If

                    If IsExtraLineLoadListAsLiveLoad() Then
                        numberOfLoadCasesInt -= 1
                    End If

                    If numberOfLoadCasesInt = count Then
                        'If the user want to print only Lx1 and Lx2 but in FE we have Lx1, Lx2 and Lx3, we will print Lx3
                        .OutTextRow(g, String.Format("{0}{2} = {1}", strINITIAL, My.Resources.SpecificPrintingRes.DistributedLiveLoad, count))
                        count += 1
                    End If

                    If Math.Abs(LCase5.mR(locAppMeasureUnit.LineMomentUnit)) > 0.0001 Then
                        .OutTextRow(g, String.Format("{0}{2} = {1}", strINITIAL, My.Resources.SpecificPrintingRes.EdgeMoment, count))
                        count += 1
                    End If

                    If IsExtraLineLoadListAsLiveLoad() Then
                        .OutTextRow(g, String.Format("{0}{2} = {1}", strINITIAL, My.Resources.SpecificPrintingRes.AdditionalLineLoads, count))
                        count += 1
                    End If

                ' Case6 has two dead-load cases: 1 is slab weight + covering (plus extra line
                ' loads when listed), 2 adds the balustrade; 3 and 4 are live loads and the
                ' optional cases start at 5.
                Case "Case6"
                    Dim LCase6 As HIT.Project.LoadsCase4To6 = CType(modelPos.Loads.GetComponent(Of LoadsCase4To6)(), LoadsCase4To6)
                    Dim Case6Text As String = String.Format("{0}1 = {1} + {2}", strINITIAL, My.Resources.SpecificPrintingRes.DeadLoadOfSlab, My.Resources.SpecificPrintingRes.WeightOfCovering, My.Resources.SpecificPrintingRes.BalustradeLoad)
                    If LCase6.ExtraLineLoadList.Count > 0 Then
                        Case6Text = Case6Text & " + " & My.Resources.SpecificPrintingRes.AdditionalLineLoads
                    End If
                    .OutTextRow(g, Case6Text)
                    Case6Text = String.Format("{0}2 = {1} + {2} + {3}", strINITIAL, My.Resources.SpecificPrintingRes.DeadLoadOfSlab, My.Resources.SpecificPrintingRes.WeightOfCovering, My.Resources.SpecificPrintingRes.BalustradeLoad)
                    .OutTextRow(g, Case6Text)
                    .OutTextRow(g, String.Format("{0}3 = {1}", strINITIAL, My.Resources.SpecificPrintingRes.DistributedLiveLoad))
                    .OutTextRow(g, String.Format("{0}4 = {1}", strINITIAL, My.Resources.SpecificPrintingRes.DistributedLiveLoad))
                    Dim count As Integer = 5
                    If Math.Abs(LCase6.mR(locAppMeasureUnit.LineMomentUnit)) > 0.0001 Then
                        .OutTextRow(g, String.Format("{0}5 = {1}", strINITIAL, My.Resources.SpecificPrintingRes.EdgeMoment))
                        count += 1
                    End If
                    If IsExtraLineLoadListAsLiveLoad() Then
                        .OutTextRow(g, String.Format("{0}{2} = {1}", strINITIAL, My.Resources.SpecificPrintingRes.AdditionalLineLoads, count))
                        count += 1
                    End If
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Runs only when Printingoptions.BuildingPhysics is true: heading, two images side by side,
    ''' certificate text, then on a fresh page the wall build-up, the Ψ chart and the Ψ table. Each
    ''' helper starts where the previous one left the frame's cursor, so their order sets the
    ''' layout.
    ''' </summary>
    Public Overridable Sub PrintBuildingPhysics(ByVal g As System.Drawing.Graphics, ByVal Page As Integer) Implements ISpecificPrinting.PrintBuildingPhysics
        If Me._PrintingOptions.BuildingPhysics Then
            With _PageFrame
                .OutTextRow(False)
                .OutTextRowf(g, String.Format("</UNL/{0}/>", My.Resources.SpecificPrintingRes.BuildingPhysics))

                ' The images start at the left edge of the client area, at the current row's Y.
                Dim curPos As Point = New Point(CInt(.Current.X), CInt(.Current.Y))
                curPos.X = CInt(.ClientBound.X)
                curPos.Y = CInt(.Current.Y)


                ' Heights keep each image's aspect ratio at fixed widths of 10 and 20 units; a
                ' 200×100 pixel image at width 10 becomes 5 units tall.
                Dim heightBuildingPhysicsImage1 As Single = CSng((10 * My.Resources.SpecificPrintingRes.BuildingPhysics1.Height) / My.Resources.SpecificPrintingRes.BuildingPhysics1.Width)
                Dim heightBuildingPhysicsImage2 As Single = CSng((20 * My.Resources.SpecificPrintingRes.BuildingPhysics2.Height) / My.Resources.SpecificPrintingRes.BuildingPhysics2.Width)
                ' Rows needed for the taller image; if fewer remain, a page is started and Y is
                ' taken from the new page, otherwise one blank row is written and the Y captured
                ' before it is kept.
                Dim minLinesForImages As Integer = CInt(Math.Max(heightBuildingPhysicsImage1, heightBuildingPhysicsImage2) / .HeightRow)
                If NewPageIfAvailableSpaceIsTooSmall(minLinesForImages, 1) Then
                    curPos.Y = CInt(.Current.Y)
                End If

                .DrawImage(g, My.Resources.SpecificPrintingRes.BuildingPhysics1, New RectangleF(curPos.X, curPos.Y, 10, heightBuildingPhysicsImage1), False)
                ' The second image begins 13 units to the right: the first image's 10-unit width
                ' plus a 3-unit gap.
                curPos.X += 13
                .DrawImage(g, My.Resources.SpecificPrintingRes.BuildingPhysics2, New RectangleF(curPos.X, curPos.Y, 20, heightBuildingPhysicsImage2), False)
                ' Places the next text row 3 units below the bottom of the taller image.
                .SetRowAtCurrentY(curPos.Y + Math.Max(heightBuildingPhysicsImage1, heightBuildingPhysicsImage2) + 3)

                .OutTextMultiRowf(g, My.Resources.SpecificPrintingRes.BuldingPhysicsCertificateText)

                ' Starts a new page unless the frame is already on the first row of one, so the
                ' characteristic values and the wall, chart and table blocks begin at a page top.
                If .RowOfPage > 1 Then
                    .NewPage()
                End If

                .OutTextRow(g, My.Resources.SpecificPrintingRes.CharacteristicValuesEnEV, False)
                .OutTextRow(False)

                Me.PrintWallConstruction(g, Page)
                Me.PrintPsiDiagram(g, Page)
                .OutTextRow(False)
                Me.PrintTablePSIValues(g, Page)
                .OutTextMultiRowf(g, My.Resources.SpecificPrintingRes.BuildingPhysicsPsiCalculatorText)
            End With
        End If
    End Sub


    ''' <summary>
    ''' Draws one row per selected element, leaving out main types FK, HT, TA, SDV, SMV and SZV,
    ''' with λeq, Req and ten Ψ values from IPsiValuesService.
    ''' </summary>
    Private Sub PrintTablePSIValues(g As Graphics, page As Integer)
        With _PageFrame
            Dim selection As IHitSelection = Me.m_serviceContainer.GetService(Of IHitSelection)()
            Dim psiSrv As IPsiValuesService = Me.m_serviceContainer.GetService(Of IPsiValuesService)()
            Dim rowHeight As Single = 7.5F
            Dim curPos As Point = New Point(CInt(.ClientBound.X), CInt(.Current.Y))
            ' Space check of 3 rows plus the table height (label row and one 7.5-unit row per
            ' element) in frame rows, counting every PosElementList item before filtering. With 4
            ' elements and HeightRow 5: 3 + CInt(37.5 / 5) = 3 + 8 = 11.
            Dim minLinesForTable As Integer = 3 + CInt(rowHeight * (1 + selection.PosElementList.Count) / .HeightRow)
            If NewPageIfAvailableSpaceIsTooSmall(minLinesForTable, 1) Then
                curPos.Y = CInt(.Current.Y)
            End If
            ' The table is 2 units narrower than the client area; column 0 gets 0.18 of that width
            ' and each of the other twelve columns 0.07.
            Dim posTableWidth As Double = PageFrame.ClientBound.Width - 2.0F
            Dim posTablecolWidth As Double() = {0.18 * posTableWidth, 0.07 * posTableWidth, 0.07 * posTableWidth, 0.07 * posTableWidth, 0.07 * posTableWidth, 0.07 * posTableWidth, 0.07 * posTableWidth, 0.07 * posTableWidth, 0.07 * posTableWidth, 0.07 * posTableWidth, 0.07 * posTableWidth, 0.07 * posTableWidth, 0.07 * posTableWidth}
            ' Row count is the filtered element count plus one for label row 0; this filter and
            ' the one for selectedElements must list the same types or the row count and the data
            ' fall out of step.
            Dim positionTable As FentaVan.Printing.Table.Table = New FentaVan.Printing.Table.Table(curPos.X, curPos.Y, posTableWidth, selection.PosElementList.Where(Function(n As IHitSumElements) n.MainType <> "FK" And n.MainType <> "HT" And n.MainType <> "TA" And n.MainType <> "SDV" And n.MainType <> "SMV" And n.MainType <> "SZV").Count + 1, posTablecolWidth)
            ' The separate header band and label row 0 are each 1.25 rows tall.
            positionTable.HeaderHeight = rowHeight * 1.25F
            positionTable.RowHeight = rowHeight
            positionTable.RowsHeight(0) = rowHeight * 1.25F
            Dim smallFontSpecial As Font = Nothing
            ' Content is assigned only when the current row belongs to the page being rendered;
            ' Draw below runs in both cases.
            If (.Page = .PageOfRow(.Row)) Then


                ' This font is disposed right after Draw, so every cell using it is drawn within
                ' this method.
                smallFontSpecial = New Font("Arial", 6.5F)

                positionTable.HeaderCells(0).IsDrawCellFrame = False
                positionTable.HeaderCells(1).IsDrawCellFrame = False

                ' Cells 0 and 1 of the header have no frame; cell 1 spans columns 1 and 2 above
                ' λeq and Req, and cell 3 spans the ten Ψ columns 3 to 12.
                positionTable.HeaderCells(1).ColumnSpan = 2
                positionTable.HeaderCells(3).Content = New InsulatingWidthInCell(smallFontSpecial)
                positionTable.HeaderCells(3).ColumnSpan = 10

                positionTable.Cells(0, 0).Content = New FormatCell(My.Resources.SpecificPrintingRes.Name, PageFrame.Font) With {.FrameCell = EFrameCell.bottom}
                positionTable.Cells(0, 1).Content = New ColumnSpan2Cell(smallFontSpecial, "λeq", "[W/(mK)]", "", "") With {.FrameCell = EFrameCell.bottom}
                positionTable.Cells(0, 2).Content = New ColumnSpan2Cell(smallFontSpecial, "Req", "[m²K/W]", "", "") With {.FrameCell = EFrameCell.bottom}

                ' Every Ψ label shows its mid line; only columns 3 and 4 also get a bottom frame.
                positionTable.Cells(0, 3).Content = New ColumnSpan2Cell(smallFontSpecial, "Ψ", "[W/(mK)]", "", "") With {.MidLineVisible = True, .FrameCell = EFrameCell.bottom}
                positionTable.Cells(0, 4).Content = New ColumnSpan2Cell(smallFontSpecial, "Ψ", "[W/(mK)]", "", "") With {.MidLineVisible = True, .FrameCell = EFrameCell.bottom}
                positionTable.Cells(0, 5).Content = New ColumnSpan2Cell(smallFontSpecial, "Ψ", "[W/(mK)]", "", "") With {.MidLineVisible = True}
                positionTable.Cells(0, 6).Content = New ColumnSpan2Cell(smallFontSpecial, "Ψ", "[W/(mK)]", "", "") With {.MidLineVisible = True}
                positionTable.Cells(0, 7).Content = New ColumnSpan2Cell(smallFontSpecial, "Ψ", "[W/(mK)]", "", "") With {.MidLineVisible = True}
                positionTable.Cells(0, 8).Content = New ColumnSpan2Cell(smallFontSpecial, "Ψ", "[W/(mK)]", "", "") With {.MidLineVisible = True}
                positionTable.Cells(0, 9).Content = New ColumnSpan2Cell(smallFontSpecial, "Ψ", "[W/(mK)]", "", "") With {.MidLineVisible = True}
                positionTable.Cells(0, 10).Content = New ColumnSpan2Cell(smallFontSpecial, "Ψ", "[W/(mK)]", "", "") With {.MidLineVisible = True}
                positionTable.Cells(0, 11).Content = New ColumnSpan2Cell(smallFontSpecial, "Ψ", "[W/(mK)]", "", "") With {.MidLineVisible = True}
                positionTable.Cells(0, 12).Content = New ColumnSpan2Cell(smallFontSpecial, "Ψ", "[W/(mK)]", "", "") With {.MidLineVisible = True}

                Dim selectedElements As List(Of IHitSumElements) = selection.PosElementList.Where(Function(n As IHitSumElements) n.MainType <> "FK" And n.MainType <> "HT" And n.MainType <> "TA" And n.MainType <> "SDV" And n.MainType <> "SMV" And n.MainType <> "SZV").ToList
                For Each hitElement As IHit2Element In selectedElements
                    ' The row is the element's position in the filtered list plus one, leaving row
                    ' 0 for labels; IndexOf finds the first match, so a repeated element would
                    ' write into the same row.
                    Dim index As Integer = selectedElements.IndexOf(hitElement) + 1
                    ' Lookups use keys 120 to 300 in steps of 20 for columns 3 to 12, the same
                    ' span as the 120-300 layer width in PrintWallConstructionTable; a dictionary
                    ' lacking any of these keys throws KeyNotFoundException.
                    Dim psiValues As Dictionary(Of Double, Double) = psiSrv.GetPSIValues(hitElement)
                    positionTable.Cells(index, 0).Content = New ValueCell(hitElement.Type, smallFontSpecial)
                    ' Values use the "0.000" format, so 0.0354 prints as 0.035.
                    positionTable.Cells(index, 1).Content = New ValueCell(String.Format("{0:0.000}", hitElement.BuildingPhysics.ThermalConductivity_Lamda), Me._PageFrame.Font)
                    positionTable.Cells(index, 2).Content = New ValueCell(String.Format("{0:0.000}", hitElement.BuildingPhysics.ThermalResistance_R), Me._PageFrame.Font)
                    positionTable.Cells(index, 3).Content = New ValueCell(String.Format("{0:0.000}", psiValues(120.0)), Me._PageFrame.Font)
                    positionTable.Cells(index, 4).Content = New ValueCell(String.Format("{0:0.000}", psiValues(140.0)), Me._PageFrame.Font)
                    positionTable.Cells(index, 5).Content = New ValueCell(String.Format("{0:0.000}", psiValues(160.0)), Me._PageFrame.Font)
                    positionTable.Cells(index, 6).Content = New ValueCell(String.Format("{0:0.000}", psiValues(180.0)), Me._PageFrame.Font)
                    positionTable.Cells(index, 7).Content = New ValueCell(String.Format("{0:0.000}", psiValues(200.0)), Me._PageFrame.Font)
                    positionTable.Cells(index, 8).Content = New ValueCell(String.Format("{0:0.000}", psiValues(220.0)), Me._PageFrame.Font)
                    positionTable.Cells(index, 9).Content = New ValueCell(String.Format("{0:0.000}", psiValues(240.0)), Me._PageFrame.Font)
                    positionTable.Cells(index, 10).Content = New ValueCell(String.Format("{0:0.000}", psiValues(260.0)), Me._PageFrame.Font)
                    positionTable.Cells(index, 11).Content = New ValueCell(String.Format("{0:0.000}", psiValues(280.0)), Me._PageFrame.Font)
                    positionTable.Cells(index, 12).Content = New ValueCell(String.Format("{0:0.000}", psiValues(300.0)), Me._PageFrame.Font)
                Next
            End If
            positionTable.Draw(g, PageFrame)
            If smallFontSpecial IsNot Nothing Then
                smallFontSpecial.Dispose()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Draws the wall build-up image with its layer table to the right, both sized from the client
    ''' width, then moves the row cursor below the table.
    ''' </summary>
    Private Sub PrintWallConstruction(g As Graphics, Page As Integer)
        Dim wallImage As Image = My.Resources.SpecificPrintingRes.WallConstruction
        With _PageFrame
            Dim curPos As Point = New Point(CInt(.Current.X), CInt(.Current.Y))
            Dim psiTable As SellaVia.Table = New SellaVia.Table
            Dim imageSize As SizeF = New SizeF(wallImage.Width, wallImage.Height)

            curPos.X = CInt(PageFrame.ClientBound.Left)
            ' Scale unit from the client width: 170 gives 1, 340 gives 2; CInt rounds, so widths
            ' of 85 or less give 0.
            Dim ratioWallConstruction As Integer = CInt(PageFrame.ClientBound.Width / 170)
            Dim maxImageRect As Rectangle = New Rectangle(curPos.X, curPos.Y, 75 * ratioWallConstruction, 60 * ratioWallConstruction)
            ' Uniform scale fitting the image into a 75×60 box times the unit; a 300×200 image
            ' with unit 1 gets min(0.25, 0.3) = 0.25 and is drawn 75×50.
            Dim ratio As Single = Math.Min(maxImageRect.Width / imageSize.Width, maxImageRect.Height / imageSize.Height)
            imageSize.Width *= ratio
            imageSize.Height *= ratio

            ' The table area is 85×50 times the scale unit, and textSize keeps those dimensions.
            Dim maxTextRect As Rectangle = New Rectangle(curPos.X, curPos.Y, 85 * ratioWallConstruction, 50 * ratioWallConstruction)
            Dim textSize As SizeF = New SizeF(maxTextRect.Width, maxTextRect.Height)
            Dim ratioText As Single = Math.Min(maxTextRect.Width / textSize.Width, maxTextRect.Height / textSize.Height)
            textSize.Width *= ratioText
            textSize.Height *= ratioText

            ' The page-break check uses only the table area's height in rows.
            Dim minLinesForTable As Integer = CInt(textSize.Height / .HeightRow)
            If (NewPageIfAvailableSpaceIsTooSmall(minLinesForTable, 1)) Then
                curPos.Y = CInt(.Current.Y)
            End If

            Dim posTableWidth As Double = 0.0
            Dim posTablecolWidth As Double() = {0.1 * textSize.Width, 0.5 * textSize.Width, 0.2 * textSize.Width, 0.2 * textSize.Width}

            ' The table starts 3 units right of the scaled image, is 3 units narrower than the
            ' table area and has 8 rows; its columns get 10, 50, 20 and 20 percent of the area
            ' width.
            Dim posTable As FentaVan.Printing.Table.Table = New FentaVan.Printing.Table.Table(curPos.X + imageSize.Width + 3, curPos.Y, (textSize.Width - 3), 8, posTablecolWidth)

            ' Image and table are drawn only when the current row is on the page being rendered,
            ' but the cursor below advances in both cases.
            If .Page = .PageOfRow(.Row) Then
                .DrawImage(g, wallImage, New RectangleF(curPos.X, curPos.Y, imageSize.Width, imageSize.Height), False)
                PrintWallConstructionTable(g, posTable)
            End If
            ' Despite its name this holds the vertical extent: 8 rows × 7.5 + 15 = 75 units below
            ' the start Y, matching the 7.5-unit rows and 15-unit header set in
            ' PrintWallConstructionTable.
            posTableWidth = posTable.Rows * 7.5 + 15
            .SetRowAtCurrentY(curPos.Y + posTableWidth)
        End With
    End Sub

    ''' <summary>
    ''' Fills a fixed eight-layer table of number, description, thickness in mm and λ; the values
    ''' are constant strings written with comma decimals whatever the current culture, and the last
    ''' thickness is the symbol h with a HIT subscript.
    ''' </summary>
    Private Sub PrintWallConstructionTable(ByVal g As Graphics, ByVal positionTable As FentaVan.Printing.Table.Table)
        Dim rowHeight As Single = 7.5
        ' Header 15 units and rows 7.5 units; PrintWallConstruction relies on these numbers when
        ' it advances the cursor.
        positionTable.HeaderHeight = rowHeight * 2
        positionTable.RowHeight = rowHeight
        positionTable.HeaderCells(0).Content = New FormatCell(My.Resources.SpecificPrintingRes.Pos, PageFrame.Font) With {.FrameCell = EFrameCell.bottom}
        positionTable.HeaderCells(1).Content = New FormatCell(My.Resources.SpecificPrintingRes.Description, PageFrame.Font) With {.FrameCell = EFrameCell.none}
        positionTable.HeaderCells(2).Content = New ColumnSpan2Cell(PageFrame.Font, My.Resources.SpecificPrintingRes.Width, String.Format("[{0}]", SellaVia.Measurement.Linear.mm.Symbol), "", "")
        positionTable.HeaderCells(3).Content = New ColumnSpan2Cell(PageFrame.Font, "λ", "[W/(mK)]", "", "")

        positionTable.Cells(0, 0).Content = New ValueCell("1", PageFrame.Font)
        positionTable.Cells(1, 0).Content = New ValueCell("2", PageFrame.Font)
        positionTable.Cells(2, 0).Content = New ValueCell("3", PageFrame.Font)
        positionTable.Cells(3, 0).Content = New ValueCell("4", PageFrame.Font)
        positionTable.Cells(4, 0).Content = New ValueCell("5", PageFrame.Font)
        positionTable.Cells(5, 0).Content = New ValueCell("6", PageFrame.Font)
        positionTable.Cells(6, 0).Content = New ValueCell("7", PageFrame.Font)
        positionTable.Cells(7, 0).Content = New ValueCell("8", PageFrame.Font)

        positionTable.Cells(0, 1).Content = New ValueCell(My.Resources.SpecificPrintingRes.ExteriorPlaster, PageFrame.Font)
        positionTable.Cells(1, 1).Content = New ValueCell(My.Resources.SpecificPrintingRes.FacadeInsulation, PageFrame.Font)
        positionTable.Cells(2, 1).Content = New ValueCell(My.Resources.SpecificPrintingRes.BaseLayer, PageFrame.Font)
        positionTable.Cells(3, 1).Content = New ValueCell(My.Resources.SpecificPrintingRes.InteriorPlaster, PageFrame.Font)
        positionTable.Cells(4, 1).Content = New ValueCell(My.Resources.SpecificPrintingRes.Screed, PageFrame.Font)
        positionTable.Cells(5, 1).Content = New ValueCell(My.Resources.SpecificPrintingRes.FootfallSoundInsulation, PageFrame.Font)
        positionTable.Cells(6, 1).Content = New ValueCell(My.Resources.SpecificPrintingRes.InsulatingStrips, PageFrame.Font)
        positionTable.Cells(7, 1).Content = New ValueCell(My.Resources.SpecificPrintingRes.ReinforcedConcreteCeiling, PageFrame.Font)

        positionTable.Cells(0, 2).Content = New ValueCell("5", PageFrame.Font)
        positionTable.Cells(1, 2).Content = New ValueCell("120-300", PageFrame.Font)
        positionTable.Cells(2, 2).Content = New ValueCell("240", PageFrame.Font)
        positionTable.Cells(3, 2).Content = New ValueCell("10", PageFrame.Font)
        positionTable.Cells(4, 2).Content = New ValueCell("50", PageFrame.Font)
        positionTable.Cells(5, 2).Content = New ValueCell("60", PageFrame.Font)
        positionTable.Cells(6, 2).Content = New ValueCell("10", PageFrame.Font)
        positionTable.Cells(7, 2).Content = New FormatCell(String.Format("h </bot/HIT/>"), PageFrame.Font)

        positionTable.Cells(0, 3).Content = New ValueCell("1,400", PageFrame.Font)
        positionTable.Cells(1, 3).Content = New ValueCell("0,035", PageFrame.Font)
        positionTable.Cells(2, 3).Content = New ValueCell("0,990", PageFrame.Font)
        positionTable.Cells(3, 3).Content = New ValueCell("1,400", PageFrame.Font)
        positionTable.Cells(4, 3).Content = New ValueCell("1,350", PageFrame.Font)
        positionTable.Cells(5, 3).Content = New ValueCell("0,035", PageFrame.Font)
        positionTable.Cells(6, 3).Content = New ValueCell("0,050", PageFrame.Font)
        positionTable.Cells(7, 3).Content = New ValueCell("2,300", PageFrame.Font)

        positionTable.Draw(g, PageFrame)
    End Sub

    ''' <summary>
    ''' Builds a spline chart with one series per selected element, plotting each Ψ dictionary entry
    ''' as a (key, value) point, and returns it as an image.
    ''' </summary>
    Private Function GetPsiValuesChart() As Image
        Dim selection As IHitSelection = Me.m_serviceContainer.GetService(Of IHitSelection)()
        Dim psiSrv As IPsiValuesService = Me.ServiceContainer.GetService(Of IPsiValuesService)()
        ' The x-axis caption is the resource text with every "t1 " removed.
        Dim chart As HIT.ChartControl.ChartControl = New HIT.ChartControl.ChartControl("", My.Resources.SpecificPrintingRes.PSIChartXAxisDescription.Replace("t1 ", String.Empty), My.Resources.SpecificPrintingRes.PSIChartYAxisDescription)
        ' An unseeded Random picks each series colour, so the colours change from one print to the
        ' next.
        Dim colorRandom As Random = New Random
        ' This filter drops HT, TA, SDV, SMV and SZV and the check below skips FK, giving the same
        ' element set as PrintTablePSIValues.
        For Each hitElement As IHit2Element In selection.PosElementList.Where(Function(n As IHitSumElements) n.MainType <> "HT" And n.MainType <> "TA" And n.MainType <> "SDV" And n.MainType <> "SMV" And n.MainType <> "SZV").ToList
            If Not hitElement.MainType.Equals("FK") Then
                Dim psiValues As Dictionary(Of Double, Double) = psiSrv.GetPSIValues(hitElement)
                Dim points As List(Of SellaVia.Math.PointD) = New List(Of SellaVia.Math.PointD)
                ' Points follow the dictionary's enumeration order.
                For Each keyValue As KeyValuePair(Of Double, Double) In psiValues
                    points.Add(New SellaVia.Math.PointD(keyValue.Key, keyValue.Value))
                Next
                Dim seriesColor As Color = Color.FromArgb(colorRandom.Next(256), colorRandom.Next(256), colorRandom.Next(256))
                chart.AddChartSeries(points, hitElement.Type, seriesColor, "Spline")
            End If
        Next
        Return chart.GetImage()
    End Function

    ''' <summary>
    ''' Reserves an 80-unit band for the chart, breaking the page first if fewer rows remain, draws
    ''' the chart only on the page being rendered, and always moves the cursor 80 units down.
    ''' </summary>
    Protected Overridable Sub PrintPsiDiagram(ByVal g As Graphics, ByVal Page As Integer)
        Dim PsiDiagramHeightNeeded As Integer = 80
        With _PageFrame
            .OutTextRow(False)
            Dim curPos As Point = New Point(CInt(.Current.X), CInt(.Current.Y))
            curPos.X = CInt(PageFrame.ClientBound.Left)
            Dim maxImageRect As Rectangle = New Rectangle(curPos.X, curPos.Y, CInt(PageFrame.ClientBound.Width), PsiDiagramHeightNeeded)

            Dim minLinesForTable As Integer = CInt(PsiDiagramHeightNeeded / .HeightRow)
            ' No blank row is written when the space suffices; after a break the band is rebuilt
            ' at the new page's Y.
            If (NewPageIfAvailableSpaceIsTooSmall(minLinesForTable, 0)) Then
                curPos.Y = CInt(.Current.Y)
                maxImageRect = New Rectangle(curPos.X, curPos.Y, CInt(PageFrame.ClientBound.Width), PsiDiagramHeightNeeded)
            End If
            If .Page = .PageOfRow(.Row) Then
                ' The chart image is built only when it will actually be drawn.
                Dim chartImage As Image = GetPsiValuesChart()
                Dim imageSize As SizeF = New SizeF(chartImage.Width, chartImage.Height)
                Const maxHeightResized As Single = 90.0F
                ' The scale is the smaller of band width over image width and 80 over 90; a
                ' 1000×300 chart in a 170-wide band gets min(0.17, 0.889) = 0.17 and is drawn
                ' 170×51.
                Dim ratio As Single = Math.Min(maxImageRect.Width / imageSize.Width, maxImageRect.Height / maxHeightResized)
                imageSize.Width *= ratio
                imageSize.Height *= ratio
                ' Centred horizontally and aligned to the bottom of the band, so the 170×51
                ' example sits 80 - 51 = 29 units below the band top.
                .DrawImage(g, chartImage, New RectangleF(CSng(maxImageRect.X + (maxImageRect.Width - imageSize.Width) / 2), CSng(curPos.Y + (maxImageRect.Height - imageSize.Height)), imageSize.Width, imageSize.Height), False)
            End If
            .SetRowAtCurrentY(CInt(curPos.Y + PsiDiagramHeightNeeded))
        End With
    End Sub

    ''' <summary>
    ''' Print the page for "BSR5 – BuildingSite Reinforcement" page
    ''' </summary>
    Public Overridable Sub PrintBuildingSiteReinforcement(ByVal g As Graphics, Page As Integer) Implements ISpecificPrinting.PrintBuildingSiteReinforcement
        With _PageFrame
            .OutTextRow(False)
            ' printString wraps the resource text at word boundaries; the "{0}" format adds no
            ' markup.
            printString(g, "{0}", My.Resources.SpecificPrintingRes.LayingNecessarySiteReinforcement)
        End With
    End Sub

    ''' <summary>
    ''' get the first load case in formula format from a circulating balcony, cantile balcony or locigga
    ''' </summary>
    Public Overridable Function GetLoadCaseFormula(loadCase As Integer) As String Implements ISpecificPrinting.GetLoadCaseFormula
        'The first load case (typically Lx1) calculated for other cases. This method is overridden for Cases 2 and 6
        Return String.Format("{1}{0}", loadCase, My.Resources.SpecificPrintingRes.LoadCaseInitial)
    End Function

    ''' <summary>
    ''' Print electronic hit elements, slab precamber, combination max
    ''' </summary>
    ''' <param name="g">The graphic object</param>
    ''' <param name="Page">The current paget</param>
    Public Overridable Sub PrintPreCamper(ByVal g As System.Drawing.Graphics, ByVal Page As Integer) Implements ISpecificPrinting.PrintPreCamper
        ' Only Case2 geometry gets the precamber section; every other case prints nothing here.
        If DirectCast(DirectCast(ServiceContainer.GetService(Of SellaVia.Common.IViewController)(), SellaVia.Common.IController).Model, HIT.Project.HitPosition).Geometry.GeometryCase = "Case2" Then
            ' Reassigns the shared measurement field, which also lets PrintLoadCases run after
            ' this method.
            locAppMeasureUnit = CType(ServiceContainer.GetService(Of SellaVia.Common.IMeasureUnitService)(), HIT.Project.IHitMeasurementService)
            Dim selection As HIT.Contract.IHitSelection = FentaVan.Extensions.ServiceContainerExtensions.GetService(Of HIT.Contract.IHitSelection)(Me.ServiceContainer)
            With Me.PageFrame
                ' Needs four rows for the heading and values or a page is started; blankLinesCount
                ' 0 adds no blank row.
                Me.NewPageIfAvailableSpaceIsTooSmall(4, 0)

                .OutTextRow(False)
                .OutTextRowf(g, String.Format("</UNL/{0}/>", My.Resources.SpecificPrintingRes.SuggestedSlabPrecamber))

                ' A positive PreCamber, given in mm, is converted to the main linear unit and
                ' printed; otherwise the row carries the (1) footnote marker, and the
                ' RecommendedPrecamber note is printed further down when PreCamber is exactly 0.
                If selection.PreCamber > 0 Then
                    .OutTextRowf(g, String.Format("{1}</TAB/{0}/>{2} = {3} {4}", _TabStop, My.Resources.SpecificPrintingRes.DueToHITElement, String.Format("{0} </bot/HIT/>", Me.TVName.getName("ü")), MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(selection.PreCamber, Linear.mm, CType(Me.locAppMeasureUnit, IHitMeasurement).MainLinearUnit).ToString(Me.locAppMeasureUnit.Format(CType(Me.locAppMeasureUnit, IHitMeasurement).MainLinearUnit)), (CType(Me.locAppMeasureUnit, IHitMeasurement).MainLinearUnit).Symbol))
                Else
                    .OutTextRowf(g, String.Format("{1}</TAB/{0}/>{2} {3}", _TabStop, My.Resources.SpecificPrintingRes.DueToHITElement, String.Format("{0} </bot/HIT/>", Me.TVName.getName("ü")), String.Format("</top/{0}/>", "(1)")))

                End If

                ' Slab deflection is printed only when the FEM solver has CombiFz results, and
                ' then only for its last combination.
                If SellaVia.FEM.FiniteElemente.GetInstance().CombiFz IsNot Nothing Then
                    Dim lastCombi As SellaVia.FEM.FemNoteValues = SellaVia.FEM.FiniteElemente.GetInstance().CombiFz.Combinations(SellaVia.FEM.FiniteElemente.GetInstance().CombiFz.Combinations.Count - 1)
                    ' Min is kept with its sign unless Max has the larger magnitude, in which case
                    ' |Max| is used: Min -12 and Max 5 print -12, Min -3 and Max 5 print 5.
                    Dim minMaxCombi As Double = lastCombi.ExtremValue.Min

                    If Math.Abs(minMaxCombi) < Math.Abs(lastCombi.ExtremValue.Max) Then
                        minMaxCombi = Math.Abs(lastCombi.ExtremValue.Max)
                    End If

                    Dim initial As String = My.Resources.SpecificPrintingRes.LoadCaseInitial
                    ' The value is converted from m; the formula comes from the bearing-list rule
                    ' with the same index as the last combination, so both lists need matching
                    ' entries, and it is shown in parentheses after the label, rewritten as in
                    ' PrintLoadCaseCombinations.
                    .OutTextRowf(g, String.Format("{1} ({5})</TAB/{0}/>{2} = {3} {4}", _TabStop, My.Resources.SpecificPrintingRes.DueToSlab, String.Format("{0} </bot/{1}/>", Me.TVName.getName("ü"), My.Resources.SpecificPrintingRes.Slab), MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(minMaxCombi, Linear.m, CType(Me.locAppMeasureUnit, IHitMeasurement).MainLinearUnit).ToString(Me.locAppMeasureUnit.Format(CType(Me.locAppMeasureUnit, IHitMeasurement).MainLinearUnit)), (CType(Me.locAppMeasureUnit, IHitMeasurement).MainLinearUnit).Symbol, SellaVia.FEM.FemBearingList.GetInstance().CombinationRules.Item(SellaVia.FEM.FiniteElemente.GetInstance().CombiFz.Combinations.Count - 1).Formular.Replace("L", initial).Replace("?", "+")))
                End If

                If selection.PreCamber = 0 Then
                    .OutTextRowf(g, String.Format("</top/{0}/>{1}", "(1)", My.Resources.SpecificPrintingRes.RecommendedPrecamber))
                End If

            End With
        End If
    End Sub


    ''' <summary>
    ''' Print the model 22 for EBALKON
    ''' </summary>
    ''' <param name="g">the print graphic object</param>
    ''' <param name="Page">the page number</param>
    Public Overridable Sub PrintSecondLoadCapacity(ByVal g As System.Drawing.Graphics, ByVal Page As Integer) Implements ISpecificPrinting.PrintSecondLoadCapacity

    End Sub

    ''' <summary>
    ''' Should print additionnal comments to the user, pease see EHITALK and EHEUBA Spec for more details
    ''' </summary>
    ''' <param name="g">the print graphic object</param>
    ''' <param name="Page">the page number</param>
    Public Overridable Sub PrintAdditionalHints(ByVal g As System.Drawing.Graphics, ByVal Page As Integer) Implements ISpecificPrinting.PrintAdditionalHints

    End Sub

    ''' <summary>
    ''' Dose the extra line load list should be recognised as a live load.
    ''' </summary>
    Protected Function IsExtraLineLoadListAsLiveLoad() As Boolean
        ' Returns True as soon as any extra line load on Pos has a p value whose magnitude exceeds
        ' 0.0001 kN/m; an empty list returns False.
        Dim locLoadsCase1To3 As HIT.Project.LoadsCase4To6 = CType(Pos.Loads.GetComponent(Of LoadsCase4To6)(), LoadsCase4To6)
        For i As Integer = 0 To locLoadsCase1To3.ExtraLineLoadList.Count - 1 Step 1
            If Math.Abs(locLoadsCase1To3.ExtraLineLoadList.Item(i).p(Lineload.kN_m)) > 0.0001 Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Word-wraps str into rows of at most an estimated number of characters, passing each row
    ''' through format; Nothing or an empty str prints nothing.
    ''' </summary>
    Protected Sub printString(ByRef g As Graphics, ByRef format As String, ByRef str As String)
        If str IsNot Nothing AndAlso str.Length <> 0 Then
            With _PageFrame
                Dim words() As String = str.Split(" "c)
                Dim span = words(0)
                ' Characters per line are estimated as client width divided by the width of a
                ' ten-letter sample, times ten; width 170 with a sample width of 17 gives 100.
                Dim maxline As Integer = CInt(.ClientBound.Width / g.MeasureString("abcdefghij", .Font).Width * 10)
                ' Formats containing BOLD get 8 fewer characters per line.
                If format.Contains("BOLD") Then
                    maxline -= 8
                End If
                For j As Integer = 1 To words.Length - 1
                    ' A word joins the row when the row is empty or the combined length stays
                    ' below maxline, the joining space not counted; an empty row always takes the
                    ' next word, so a word longer than maxline is printed alone rather than
                    ' looping.
                    If span.Length = 0 OrElse span.Length + words(j).Length < maxline Then
                        If span <> String.Empty Then
                            span &= " "
                        End If
                        span &= words(j)
                    Else
                        .OutTextRowf(g, String.Format(format, span))
                        span = String.Empty
                        ' Decrementing j re-examines the word that did not fit, so it starts the
                        ' next row.
                        j -= 1
                    End If
                Next
                ' Flushes the last row; with a single word this is the only output.
                .OutTextRowf(g, String.Format(format, span))
            End With
        End If
    End Sub

    Public Overridable Sub PrintFireProtection(ByVal g As System.Drawing.Graphics, ByVal Page As Integer) Implements ISpecificPrinting.PrintFireProtection
        'Implemented only for CWP
    End Sub

    ''' <summary>
    ''' print the HIT quality pictures.
    ''' </summary>
    ''' <param name="g">The graphic object.</param>
    ''' <param name="Page">The page object.</param>
    Protected Overridable Sub PrintQualityMarks(ByVal g As System.Drawing.Graphics, ByVal Page As Integer) Implements ISpecificPrinting.PrintQualityMarks
        With Me._PageFrame
            ' Needs 5 rows left or a page is started; otherwise one blank row is written.
            NewPageIfAvailableSpaceIsTooSmall(5, 1)
            Dim spaceOnTheRightNeeded As Single = 20.0F
            ' The image height keeps the resource image's aspect ratio at a width of 20 units.
            Dim imageHeight As Single = CSng((spaceOnTheRightNeeded * My.Resources.SpecificPrintingRes.CE_HIT_18_0189.Height) / My.Resources.SpecificPrintingRes.CE_HIT_18_0189.Width)
            Dim margin As Single = 5.0F
            ' Strip reserved on the right for the image: 20 units plus a 5-unit margin on each
            ' side, 30 in all.
            Dim space As Single = spaceOnTheRightNeeded + 2 * margin

            'Print the text
            Dim savedClientBound As RectangleF = .ClientBound
            ' The text is wrapped inside the client area minus that strip; the saved bounds are
            ' restored right after so later output uses the full width.
            .ClientBound = New RectangleF(.ClientBound.X, .ClientBound.Y, .ClientBound.Width - space, .ClientBound.Height)


            .OutTextMultiRowf(g, My.Resources.PagePrintingResultsRes.TheHITProductRangeIsCoveredBy, "</BOLD/{0}/>")

            .ClientBound = savedClientBound


            'Print the image
            Dim imageRect As RectangleF = New RectangleF(.ClientBound.Left + .ClientBound.Width - space + margin, .Current.Y - .HeightRow - imageHeight, spaceOnTheRightNeeded, imageHeight)
            ' The image sits in the reserved strip 5 units in from its left edge, with its bottom
            ' one row height above the current Y reached after the text.
            .DrawImage(g, My.Resources.SpecificPrintingRes.CE_HIT_18_0189, imageRect, False)
        End With
    End Sub

    ''' <summary>
    ''' Returns the TVName name followed by its index for the key; when that pair equals the key
    ''' written twice, ignoring case (for "gExtra", "gExtragExtra"), valueIfEmpty is returned
    ''' instead.
    ''' </summary>
    Protected Function GetTVNameOrDefault(propertyName As String, valueIfEmpty As String) As String
        Dim name As String = TVName.getName(propertyName)
        Dim index As String = TVName.getIndex(propertyName)

        If String.Equals(name & index, propertyName & propertyName, StringComparison.InvariantCultureIgnoreCase) Then
            Return valueIfEmpty
        End If

        Return name & index
    End Function

    ''' <summary>
    ''' Starts a new page and returns True when fewer than minLinesCount rows remain; otherwise
    ''' passes blankLinesCount to OutTextRow and returns False. Callers that cached a Y re-read
    ''' .Current.Y on True and keep the cached Y on False.
    ''' </summary>
    Protected Function NewPageIfAvailableSpaceIsTooSmall(minLinesCount As Integer, Optional blankLinesCount As Integer = 0) As Boolean
#If DEBUG Then
        ' Debug builds only: logs the number of rows remaining before the page end.
        System.Diagnostics.Debug.WriteLine("RowDistanceToPageEnded " & _PageFrame.RowDistanceToPageEnd)
#End If
        With _PageFrame
            If (.RowDistanceToPageEnd < minLinesCount) Then
                .NewPage()
                Return True
            Else
                .OutTextRow(blankLinesCount)
            End If
        End With
        Return False
    End Function

End Class
