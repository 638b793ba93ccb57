' Produces US and ETA variants of a HIT2 printout by overriding section printers of
' SpecificPrinting_HIT2_DIN1045_1. Each section writes rows into the shared _PageFrame, and inline
' tags such as </UNL/…/>, </TAB/n/> and </BOT/…/> inside the text are passed to its OutTextRowf
' and OutTextMultiRowf. The US class prints load values and a numbered load-case list from
' components attached to the position, followed by a fire protection note, a site reinforcement
' note, and a text block with an image in a right-hand column. PrintLoadCases reads the shared
' locAppMeasureUnit field without setting it, so it relies on an earlier assignment such as the
' one in PrintLoads. The ETA class keeps the base quality marks and prints fire protection as an
' image with text beside it.
Imports System.Drawing
Imports HIT.Project
Imports HIT.Contract
Imports SellaVia.Common
Imports FentaVan.Extensions

''' <summary>
''' Both classes here carry this attribute with the same first two arguments; only the label
''' differs, US HIT2 versus ETA HIT2.
''' </summary>
<HitSpecificPrinting(1, "All", "US HIT2")>
Public Class SpecificPrinting_HIT2_US
    Inherits SpecificPrinting_HIT2_DIN1045_1

    ''' <summary>
    ''' The provider is handed to the base, and the methods below reach it through ServiceContainer
    ''' to resolve the measure-unit service and the view controller.
    ''' </summary>
    Public Sub New(ByVal serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    ''' <summary>
    ''' Prints a header, then one row per load with its value converted to the current unit, then
    ''' optional load-train rows and the list of extra line loads, and finally the HIT2 mass block
    ''' when that component exists.
    ''' </summary>
    Public Overrides Sub PrintLoads(ByVal g As Graphics, ByVal Page As Integer)
        With _PageFrame
            Dim locLoadCollection As LoadsCase4To6 = Pos.Loads.GetComponent(Of LoadsCase4To6)
            ' Kept in a field rather than a local because PrintLoadCases reads it later; the
            ' service is requested as IMeasureUnitService and cast to IHitMeasurementService.
            locAppMeasureUnit = CType(ServiceContainer.GetService(GetType(IMeasureUnitService)), IHitMeasurementService)
            Dim partialSafety As PartialSafetyFactor_gp = Pos.Loads.GetComponent(Of PartialSafetyFactor_gp)
            .OutTextRow(False)
            .OutTextRowf(g, $"</UNL/{ My.Resources.SpecificPrintingRes.Loading }/>")
            ' The format writes the description first, then tabs to _TabStop and writes the symbol
            ' with its index in </BOT/> markup, the value and the unit symbol;
            ' ValueToStringWithFormat receives the variable id that selects the value's format.
            .OutTextRowf(g, String.Format("{6}</TAB/{0}/>{1} = {2} {3}", _TabStop, String.Format("{0}</BOT/{1}/>", TVName.getName("gPL"), TVName.getIndex("gPL")), locAppMeasureUnit.ValueToStringWithFormat(locLoadCollection.gSlab(locAppMeasureUnit.DistributedloadUnit), EVarNameID.vnPlatten__gSlab), locAppMeasureUnit.DistributedloadUnit.Symbol, "</SYM/g/></BOT/F/>", partialSafety.g.ToString("0.0##"), My.Resources.SpecificPrintingRes.SlabWeight))
            .OutTextRowf(g, String.Format("{6}</TAB/{0}/>{1} = {2} {3}", _TabStop, String.Format("{0}</BOT/{1}/>", TVName.getName("p"), TVName.getIndex("p")), locAppMeasureUnit.ValueToStringWithFormat(locLoadCollection.p(locAppMeasureUnit.DistributedloadUnit), EVarNameID.vnPlatten_p), locAppMeasureUnit.DistributedloadUnit.Symbol, "</SYM/g/></BOT/F/>", partialSafety.p.ToString("0.0##"), My.Resources.SpecificPrintingRes.LiveLoad))
            ' using Zug
            Dim locLoadsTrain As LoadTrain = Pos.Loads.GetComponent(Of LoadTrain)
            ' The load train is optional, so its two rows appear only when the component exists;
            ' its values are formatted with the unit's Format string rather than
            ' ValueToStringWithFormat.
            If locLoadsTrain IsNot Nothing Then
                .OutTextRowf(g, String.Format("{6}</TAB/{0}/>{1} = {2} {3}", _TabStop, String.Format("{0}</BOT/{1} {2}/>", TVName.getName("qZug"), TVName.getIndex(""), ""), locLoadsTrain.q(locAppMeasureUnit.LineloadUnit).ToString(locAppMeasureUnit.Format(locAppMeasureUnit.LineloadUnit)), locAppMeasureUnit.LineloadUnit.Symbol, "</SYM/g/></BOT/F/>", partialSafety.p.ToString("0.0##"), My.Resources.SpecificPrintingRes.LoadArrangement))
                ' This row has no description column, so the text starts directly at the tab stop.
                .OutTextRowf(g, String.Format("</TAB/{0}/>{1} = {2} {3}", _TabStop, TVName.getName("aZug"), locLoadsTrain.a(locAppMeasureUnit.SlabLinearUnit).ToString(locAppMeasureUnit.Format(locAppMeasureUnit.SlabLinearUnit)), locAppMeasureUnit.SlabLinearUnit.Symbol))
            End If

            Dim Snow As SnowLoad = Pos.Loads.GetComponent(Of SnowLoad)
            Dim hitSafet As PartialSafetyFactor_US = Pos.Loads.GetComponent(Of PartialSafetyFactor_US)
            ' Snow and the US safety component are dereferenced without a Nothing check, so a
            ' position printed by this class must carry both; the value shown is s0 in
            ' distributed-load units.
            .OutTextRowf(g, String.Format("{6}</TAB/{0}/>{1} = {2} {3}", _TabStop, TVName.getName("s"), Snow.s0(locAppMeasureUnit.DistributedloadUnit).ToString(locAppMeasureUnit.Format(locAppMeasureUnit.DistributedloadUnit)), locAppMeasureUnit.DistributedloadUnit.Symbol, "</SYM/g/></BOT/F/>", hitSafet.Snow.ToString("0.0##"), My.Resources.SpecificPrintingRes.SnowLoad))

            ' The suffix stays empty for every other geometry case, and for cases 2, 3, 5 and 6 it
            ' is filled only when gBalSurrounding is set.
            Dim Circulating As String = String.Empty
            Select Case Pos.Geometry.GeometryCase
                Case "Case2", "Case3", "Case5", "Case6"
                    If CType(Pos.Loads.GetComponent(Of LoadsCase4To6), LoadsCase4To6).gBalSurrounding Then
                        Circulating = $" ({My.Resources.SpecificPrintingRes.Circulating})"
                    End If
            End Select
            ' {7}{6} places the balustrade description before the suffix, so the row reads like
            ' the description followed by the Circulating text in brackets, then the line-load
            ' value.
            .OutTextRowf(g, String.Format("{7}{6}</TAB/{0}/>{1} = {2} {3}", _TabStop, String.Format("{0}</BOT/{1}/>", TVName.getName("gGel"), TVName.getIndex("gGel")), locAppMeasureUnit.ValueToStringWithFormat(locLoadCollection.gBal(locAppMeasureUnit.LineloadUnit), EVarNameID.vnPlatten_gBal), locAppMeasureUnit.LineloadUnit.Symbol, "</SYM/g/></BOT/F/>", partialSafety.g.ToString("0.0##"), Circulating, My.Resources.SpecificPrintingRes.BalustradeLoad))
            .OutTextRowf(g, String.Format("{6}</TAB/{0}/>{1} = {2} {3}", _TabStop, String.Format("{0}</BOT/{1}/>", TVName.getName("mR"), TVName.getIndex("mR")), locAppMeasureUnit.ValueToStringWithFormat(locLoadCollection.mR(locAppMeasureUnit.LineMomentUnit), EVarNameID.vnPlatten_mR), locAppMeasureUnit.LineMomentUnit.Symbol, "</SYM/g/></BOT/F/>", partialSafety.p.ToString("0.0##"), My.Resources.SpecificPrintingRes.EdgeMoment))
            .OutTextRowf(g, String.Format("{6}</TAB/{0}/>{1} = {2} {3}", _TabStop, String.Format("{0}</BOT/{1}/>", TVName.getName("gBel"), TVName.getIndex("gBel")), locAppMeasureUnit.ValueToStringWithFormat(locLoadCollection.gCover(locAppMeasureUnit.DistributedloadUnit), EVarNameID.vnPlatten_gCover), locAppMeasureUnit.DistributedloadUnit.Symbol, "</SYM/g/></BOT/F/>", partialSafety.g.ToString("0.0##"), My.Resources.SpecificPrintingRes.WeightOfCovering))
            ' The header and three rows per extra line load appear only for a non-empty list; each
            ' index gets a comma and the load's Direction enum name in lower case, so loads in
            ' different directions are told apart.
            If locLoadCollection.ExtraLineLoadList.Count > 0 Then
                .OutTextRowf(g, String.Format(My.Resources.SpecificPrintingRes.AdditionalLineLoads), False)
                For i As Integer = 0 To locLoadCollection.ExtraLineLoadList.Count - 1
                    Dim Direction As String = locLoadCollection.ExtraLineLoadList(i).Direction.ToString.ToLower
                    ' The first row pairs the g and p line loads; symbols come from
                    ' GetTVNameOrDefault, with g and p passed as the defaults.
                    .OutTextRowf(g, String.Format("</TAB/{0}/>{1} = {2} {3}, {4} = {5} {6}", _TabStop, String.Format("{0}</BOT/{1},{2}/>", GetTVNameOrDefault("gExtra", "g"), TVName.getIndex("addLineLoad"), Direction), locAppMeasureUnit.ValueToStringWithFormat(locLoadCollection.ExtraLineLoadList(i).g(locAppMeasureUnit.LineloadUnit), EVarNameID.vnPlatten_gExtra), locAppMeasureUnit.LineloadUnit.Symbol, String.Format("{0}</BOT/{1},{2}/>", GetTVNameOrDefault("pExtra", "p"), TVName.getIndex("addLineLoad_p"), Direction), locAppMeasureUnit.ValueToStringWithFormat(locLoadCollection.ExtraLineLoadList(i).p(locAppMeasureUnit.LineloadUnit), EVarNameID.vnPlatten_pExtra), locAppMeasureUnit.LineloadUnit.Symbol))
                    ' The second row holds the snow line load of the same entry, using S as the
                    ' default symbol.
                    .OutTextRowf(g, String.Format("</TAB/{0}/>{1} = {2} {3}", _TabStop, String.Format("{0}</BOT/{1},{2}/>", GetTVNameOrDefault("sExtra", "S"), TVName.getIndex("addLineLoad"), Direction), locAppMeasureUnit.ValueToStringWithFormat(locLoadCollection.ExtraLineLoadList(i).Snow(locAppMeasureUnit.LineloadUnit), EVarNameID.vnPlatten_SExtra), locAppMeasureUnit.LineloadUnit.Symbol))
                    ' The third row holds length l and coordinates x and y, all in SlabLinearUnit,
                    ' and reuses {3} for the unit symbol after each value.
                    .OutTextRowf(g, String.Format("</TAB/{0}/>{1} = {2} {3}, {4} = {5} {3}, {6} = {7} {3}", _TabStop, "l", locAppMeasureUnit.ValueToStringWithFormat(locLoadCollection.ExtraLineLoadList(i).l(locAppMeasureUnit.SlabLinearUnit), EVarNameID.vnPlatten_l), locAppMeasureUnit.SlabLinearUnit.Symbol, "x", locAppMeasureUnit.ValueToStringWithFormat(locLoadCollection.ExtraLineLoadList(i).x(locAppMeasureUnit.SlabLinearUnit), EVarNameID.vnPlatten_x), "y", locAppMeasureUnit.ValueToStringWithFormat(locLoadCollection.ExtraLineLoadList(i).y(locAppMeasureUnit.SlabLinearUnit), EVarNameID.vnPlatten_y)))
                Next
            End If
        End With
        ' This runs after the With block, and only when the position has the LoadsMassVAndVasM
        ' component.
        Dim LoadsMassV As LoadsMassVAndVasM = Pos.Loads.GetComponent(Of LoadsMassVAndVasM)
        If LoadsMassV IsNot Nothing Then PrintLoadsHit2(g, Page, LoadsMassV)
    End Sub

    ''' <summary>
    ''' Lists numbered load cases for the geometry case; numbers stay consecutive because each
    ''' optional case advances locCaseIndex only when it is printed. Geometry cases outside Case2 to
    ''' Case6 print only the header.
    ''' </summary>
    Public Overrides Sub PrintLoadCases(ByVal g As Graphics, ByVal Page As Integer)
        With _PageFrame
            ' This local Pos, taken from the view controller's model, shadows the Pos used by the
            ' other methods for the rest of this method.
            Dim Pos = CType(ServiceContainerExtensions.GetService(Of IViewController)(ServiceContainer).Model, HitPosition)
            .OutTextRow(False)
            .OutTextRowf(g, $"</UNL/{My.Resources.SpecificPrintingRes.LoadCases}/>")

            ' fs is the prefix before each case number, so each row reads as prefix and number, an
            ' equals sign, then the description.
            Dim fs As String = My.Resources.SpecificPrintingRes.LoadCaseInitial
            Select Case Pos.Geometry.GeometryCase
                Case "Case2"
                    Dim locLoadsCollection As LoadsCase4To6 = Pos.Loads.GetComponent(Of LoadsCase4To6)
                    ' Case 1 is always the dead load; additional line loads join its text whenever
                    ' the list has entries, whether or not they also get their own live case
                    ' below.
                    Dim locLoadCasesInitial As String = $"{fs}1 = {My.Resources.SpecificPrintingRes.DeadLoad} ({My.Resources.SpecificPrintingRes.WeightOfSlab} + {My.Resources.SpecificPrintingRes.WeightOfCovering} + {My.Resources.SpecificPrintingRes.WeightOfRailing})"
                    If locLoadsCollection.ExtraLineLoadList.Count > 0 Then
                        locLoadCasesInitial &= $"+{My.Resources.SpecificPrintingRes.AdditionalLineLoads}"
                    End If
                    .OutTextRow(g, locLoadCasesInitial)
                    .OutTextRow(g, $"{fs}2 = {My.Resources.SpecificPrintingRes.DistributedLiveLoad}")
                    Dim locCaseIndex As Integer = 3
                    ' An edge moment of magnitude up to 0.0001 in LineMomentUnit counts as absent.
                    ' For example, a nonzero mR without extra line loads as live load gives 1
                    ' dead, 2 live, 3 edge moment, 4 snow.
                    If Math.Abs(locLoadsCollection.mR(locAppMeasureUnit.LineMomentUnit)) > 0.0001 Then
                        .OutTextRow(g, $"{fs}{locCaseIndex} = {My.Resources.SpecificPrintingRes.EdgeMoment}") : locCaseIndex += 1
                    End If
                    If IsExtraLineLoadListAsLiveLoad() Then
                        .OutTextRow(g, $"{fs}{locCaseIndex} = {My.Resources.SpecificPrintingRes.AdditionalLineLoads}") : locCaseIndex += 1
                    End If
                    .OutTextRow(g, $"{fs}{locCaseIndex} = {My.Resources.SpecificPrintingRes.SnowLoad}")
                Case "Case3"
                    Dim locLoadsCollection As LoadsCase4To6 = Pos.Loads.GetComponent(Of LoadsCase4To6)
                    Dim locLoadCasesInitial As String = $"{fs}1 = {My.Resources.SpecificPrintingRes.DeadLoad} ({My.Resources.SpecificPrintingRes.WeightOfSlab} + {My.Resources.SpecificPrintingRes.WeightOfCovering} + {My.Resources.SpecificPrintingRes.WeightOfRailing})"
                    If locLoadsCollection.ExtraLineLoadList.Count > 0 Then
                        locLoadCasesInitial &= $" + {My.Resources.SpecificPrintingRes.AdditionalLineLoads}"
                    End If
                    .OutTextRow(g, locLoadCasesInitial)
                    ' Case3 has two live cases and two snow cases: with no optional cases the list
                    ' is 1 dead, 2 and 3 live, 4 and 5 snow; with both it runs to 7.
                    .OutTextRow(g, $"{fs}{2} = {My.Resources.SpecificPrintingRes.DistributedLiveLoad}")
                    .OutTextRow(g, $"{fs}{3} = {My.Resources.SpecificPrintingRes.DistributedLiveLoad}")
                    Dim locCaseIndex As Integer = 4
                    If Math.Abs(locLoadsCollection.mR(locAppMeasureUnit.LineMomentUnit)) > 0.0001 Then
                        .OutTextRow(g, $"{fs}{locCaseIndex} = {My.Resources.SpecificPrintingRes.EdgeMoment}") : locCaseIndex += 1
                    End If
                    If IsExtraLineLoadListAsLiveLoad() Then
                        .OutTextRow(g, $"{fs}{locCaseIndex} = {My.Resources.SpecificPrintingRes.AdditionalLineLoads}") : locCaseIndex += 1
                    End If
                    .OutTextRow(g, $"{fs}{locCaseIndex} = {My.Resources.SpecificPrintingRes.SnowLoad}")
                    ' The second snow case takes the next number without advancing locCaseIndex,
                    ' since nothing follows it.
                    .OutTextRow(g, $"{fs}{locCaseIndex + 1} = {My.Resources.SpecificPrintingRes.SnowLoad}")
                Case "Case4"
                    Dim locLoadsCollection As LoadsCase4To6 = Pos.Loads.GetComponent(Of LoadsCase4To6)
                    Dim locLoadCasesInitial As String = $"{fs}1 = {My.Resources.SpecificPrintingRes.DeadLoad} ({My.Resources.SpecificPrintingRes.WeightOfSlab} + {My.Resources.SpecificPrintingRes.WeightOfCovering} + {My.Resources.SpecificPrintingRes.WeightOfRailing})"
                    If locLoadsCollection.ExtraLineLoadList.Count > 0 Then
                        locLoadCasesInitial &= $"+{My.Resources.SpecificPrintingRes.AdditionalLineLoads}"
                    End If
                    .OutTextRow(g, locLoadCasesInitial)

                    ' Case4 has two live cases but only one snow case, so optional cases start at
                    ' 4.
                    .OutTextRow(g, $"{fs}2 = {My.Resources.SpecificPrintingRes.DistributedLiveLoad}")
                    .OutTextRow(g, $"{fs}3 = {My.Resources.SpecificPrintingRes.DistributedLiveLoad}")
                    Dim locCaseIndex As Integer = 4
                    If Math.Abs(locLoadsCollection.mR(locAppMeasureUnit.LineMomentUnit)) > 0.0001 Then
                        .OutTextRow(g, $"{fs}{locCaseIndex} = {My.Resources.SpecificPrintingRes.EdgeMoment}") : locCaseIndex += 1
                    End If
                    If IsExtraLineLoadListAsLiveLoad() Then
                        .OutTextRow(g, $"{fs}{locCaseIndex} = {My.Resources.SpecificPrintingRes.AdditionalLineLoads}") : locCaseIndex += 1
                    End If
                    .OutTextRow(g, $"{fs}{locCaseIndex} = {My.Resources.SpecificPrintingRes.SnowLoad}")
                Case "Case5"
                    Dim locLoadsCollection As LoadsCase4To6 = Pos.Loads.GetComponent(Of LoadsCase4To6)
                    Dim locLoadCasesInitial As String = $"{fs}1 = {My.Resources.SpecificPrintingRes.DeadLoad} ({My.Resources.SpecificPrintingRes.WeightOfSlab} + {My.Resources.SpecificPrintingRes.WeightOfCovering} + {My.Resources.SpecificPrintingRes.WeightOfRailing})"
                    If locLoadsCollection.ExtraLineLoadList.Count > 0 Then
                        locLoadCasesInitial &= $"+{My.Resources.SpecificPrintingRes.AdditionalLineLoads}"
                    End If
                    .OutTextRow(g, locLoadCasesInitial)
                    Dim locCaseIndex As Integer = 2
                    .OutTextRow(g, $"{fs}{locCaseIndex} = {My.Resources.SpecificPrintingRes.DistributedLiveLoad}") : locCaseIndex += 1
                    .OutTextRow(g, $"{fs}{locCaseIndex} = {My.Resources.SpecificPrintingRes.DistributedLiveLoad}") : locCaseIndex += 1

                    ' Whether Case5 gets a third live case is inferred from maxLF of the
                    ' FiniteElemente instance, minus the optional cases and the snow case.
                    ' Example: maxLF 6 with edge moment and extra live line loads gives 6-1-1-1 =
                    ' 3, which equals locCaseIndex, so cases run live 3, edge 4, additional 5,
                    ' snow 6; maxLF 5 gives 2 and no third live case.
                    Dim locAllCases As Integer = SellaVia.FEM.FiniteElemente.GetInstance().maxLF
                    If Math.Abs(locLoadsCollection.mR(locAppMeasureUnit.LineMomentUnit)) > 0.0001 Then locAllCases -= 1
                    If IsExtraLineLoadListAsLiveLoad() Then locAllCases -= 1
                    locAllCases -= 1

                    ' This is an equality test, so any other remainder, larger or smaller, leaves
                    ' the third live case out.
                    If locAllCases = locCaseIndex Then
                        .OutTextRow(g, $"{fs}{locCaseIndex} = {My.Resources.SpecificPrintingRes.DistributedLiveLoad}") : locCaseIndex += 1
                    End If


                    If Math.Abs(locLoadsCollection.mR(locAppMeasureUnit.LineMomentUnit)) > 0.0001 Then
                        .OutTextRow(g, $"{fs}{locCaseIndex} = {My.Resources.SpecificPrintingRes.EdgeMoment}") : locCaseIndex += 1
                    End If
                    If IsExtraLineLoadListAsLiveLoad() Then
                        .OutTextRow(g, $"{fs}{locCaseIndex} = {My.Resources.SpecificPrintingRes.AdditionalLineLoads}") : locCaseIndex += 1
                    End If
                    .OutTextRow(g, $"{fs}{locCaseIndex} = {My.Resources.SpecificPrintingRes.SnowLoad}")
                Case "Case6"
                    Dim locLoadsCollection As LoadsCase4To6 = Pos.Loads.GetComponent(Of LoadsCase4To6)
                    Dim locLoadCasesInitial As String = $"{fs}1 = {My.Resources.SpecificPrintingRes.DeadLoad} ({My.Resources.SpecificPrintingRes.WeightOfSlab} + {My.Resources.SpecificPrintingRes.WeightOfCovering} + {My.Resources.SpecificPrintingRes.WeightOfRailing})"
                    If locLoadsCollection.ExtraLineLoadList.Count > 0 Then
                        locLoadCasesInitial &= $" + {My.Resources.SpecificPrintingRes.AdditionalLineLoads}"
                    End If
                    .OutTextRow(g, locLoadCasesInitial)
                    ' Case6 adds a second dead-load case from slab, covering and balustrade before
                    ' its two live cases, so optional cases start at 5 and two snow cases close
                    ' the list.
                    locLoadCasesInitial = $"{fs}2 = {My.Resources.SpecificPrintingRes.DeadLoadOfSlab} + {My.Resources.SpecificPrintingRes.WeightOfCovering} + {My.Resources.SpecificPrintingRes.BalustradeLoad}"
                    .OutTextRow(g, locLoadCasesInitial)
                    .OutTextRow(g, $"{fs}3 = {My.Resources.SpecificPrintingRes.DistributedLiveLoad}")
                    .OutTextRow(g, $"{fs}4 = {My.Resources.SpecificPrintingRes.DistributedLiveLoad}")
                    Dim locCaseIndex As Integer = 5
                    If Math.Abs(locLoadsCollection.mR(locAppMeasureUnit.LineMomentUnit)) > 0.0001 Then
                        .OutTextRow(g, $"{fs}{locCaseIndex} = {My.Resources.SpecificPrintingRes.EdgeMoment}") : locCaseIndex += 1
                    End If
                    If IsExtraLineLoadListAsLiveLoad() Then
                        .OutTextRow(g, $"{fs}{locCaseIndex} = {My.Resources.SpecificPrintingRes.AdditionalLineLoads}") : locCaseIndex += 1
                    End If
                    .OutTextRow(g, $"{fs}{locCaseIndex} = {My.Resources.SpecificPrintingRes.SnowLoad}")
                    .OutTextRow(g, $"{fs}{locCaseIndex + 1} = {My.Resources.SpecificPrintingRes.SnowLoad}")
            End Select

        End With
    End Sub

    ''' <summary>
    ''' A blank row is written even when fire protection is None; the header and note follow only
    ''' for other settings.
    ''' </summary>
    Public Overrides Sub PrintFireProtection(ByVal g As Graphics, ByVal Page As Integer)
        With _PageFrame
            .OutTextRow(False)
            If Not Pos.GeneralStatements.FireProtection.Equals(FireProtectionType.None) Then
                .OutTextRow(False)
                .OutTextRowf(g, $"</UNL/{My.Resources.SpecificPrintingRes.FireProtection}/>")
                .OutTextMultiRowf(g, My.Resources.SpecificPrintingRes.FireResistanceTheChoosenUnitsFulfillTheRequirementsOfFireProtectionClassR90AccordingToASTME119)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Writes the header, then the site reinforcement text through printString with a plain {0}
    ''' pattern.
    ''' </summary>
    Public Overrides Sub PrintBuildingSiteReinforcement(ByVal g As Graphics, ByVal Page As Integer)
        With _PageFrame
            .OutTextRow(False)
            .OutTextRowf(g, $"</UNL/{My.Resources.SpecificPrintingRes.RequiredSupplementaryReinforcement}/>")
            printString(g, "{0}", My.Resources.SpecificPrintingRes.LayingNecessarySiteReinforcement)
        End With
    End Sub

    ''' <summary>
    ''' Writes bold multi-line text in a client area narrowed on the right and draws the ICC image
    ''' in the freed column.
    ''' </summary>
    Protected Overrides Sub PrintQualityMarks(g As Graphics, Page As Integer)
        With _PageFrame
            NewPageIfAvailableSpaceIsTooSmall(5, 1)
            Dim locBaseLine As Single = .Current.Y
            Dim locFormHeight As Single = .HeightRow
            Dim locWidth As Single = 15
            ' Height keeps the bitmap's aspect ratio at width 15; for example, a 300 by 200 image
            ' gives 15 * 200 / 300 = 10.
            Dim locHeight As Single = locWidth * My.Resources.SpecificPrintingRes.ICC.Height / My.Resources.SpecificPrintingRes.ICC.Width
            Dim locICCMarginToText As Single = 0

            ' The column reserved for the image is its width plus a gap on both sides; with the
            ' gap at 0 this is 15.
            Dim locMargin As Single = locWidth + 2 * locICCMarginToText
            Dim oldbound = .ClientBound
            ' Narrowing the bound keeps wrapped text out of the image column, and restoring it
            ' right after gives later sections the full width again.
            .ClientBound = New RectangleF(.ClientBound.X, .ClientBound.Y, .ClientBound.Width - locMargin, .ClientBound.Height)
            .OutTextMultiRowf(g, My.Resources.PagePrintingResultsRes.TheHITProductRangeIsCoveredBy_US, "</BOLD/{0}/>")
            .ClientBound = oldbound
            Dim DesignMarkRow As Integer = _PageFrame.Row
            ' The image sits at the right edge of the restored bound, with its bottom one row
            ' height above Current.Y as left by the text, so it lines up with the last text row.
            Dim ButtonRectF As New RectangleF(.ClientBound.Left + .ClientBound.Width - locMargin + locICCMarginToText, .Current.Y - .HeightRow - locHeight, locWidth, locHeight)
            .DrawImage(g, My.Resources.SpecificPrintingRes.ICC, ButtonRectF, False)
        End With
    End Sub

End Class

<HitSpecificPrinting(1, "All", "ETA HIT2")>
Public Class SpecificPrinting_HIT2_ETA
    Inherits SpecificPrinting_HIT2_DIN1045_1

    Public Sub New(ByVal serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    ''' <summary>
    ''' Delegates unchanged to the base quality marks.
    ''' </summary>
    Protected Overrides Sub PrintQualityMarks(g As Graphics, Page As Integer)
        MyBase.PrintQualityMarks(g, Page)
    End Sub

    ''' <summary>
    ''' Prints a header, then the fire image at the left margin with the requirements text beside
    ''' it, starting at the image's mid-height.
    ''' </summary>
    Public Overrides Sub PrintFireProtection(ByVal g As Graphics, ByVal Page As Integer)
        With _PageFrame
            .OutTextRow(False)
            If Not Pos.GeneralStatements.FireProtection.Equals(FireProtectionType.None) Then
                NewPageIfAvailableSpaceIsTooSmall(7, 1)
                .OutTextRowf(g, $"</UNL/{My.Resources.SpecificPrintingRes.FireProtection}/>")
                ' The point is first built from Current, and then both coordinates are
                ' overwritten, X with the client's left edge; CInt rounds the Single values to
                ' whole units.
                Dim locAbsRectF As Point = New Point(CInt(_PageFrame.Current.X), CInt(_PageFrame.Current.Y))
                locAbsRectF.X = CInt(_PageFrame.ClientBound.X)
                locAbsRectF.Y = CInt(_PageFrame.Current.Y)
                Const locFirePicMaxWidth As Integer = 20
                ' Height follows the image's aspect ratio at width 20, as the ICC image does in
                ' the US quality marks.
                Dim locFirePicMaxHeight As Single = locFirePicMaxWidth * My.Resources.SpecificPrintingRes.FireProtection1.Height / My.Resources.SpecificPrintingRes.FireProtection1.Width
                ' Draws only when the current row belongs to the page being rendered, so the image
                ' and text appear on that page alone.
                If .Page = .PageOfRow(.Row) Then
                    .DrawImage(g, My.Resources.SpecificPrintingRes.FireProtection1, New RectangleF(locAbsRectF.X, locAbsRectF.Y, locFirePicMaxWidth, locFirePicMaxHeight), False)
                    ' Moving the row to the image's vertical middle and indenting the text by the
                    ' image width places the text beside the picture rather than under it.
                    .SetRowAtCurrentY(locAbsRectF.Y + locFirePicMaxHeight / 2)
                    .OutTextMultiRowf(g, locFirePicMaxWidth, My.Resources.SpecificPrintingRes.FireResistanceRequirementsText)
                End If
                ' This runs whether or not the block was drawn, moving the row 3 units below the
                ' image's bottom so later rows get the same positions on every pass.
                .SetRowAtCurrentY(locAbsRectF.Y + locFirePicMaxHeight + 3)
            End If
        End With
    End Sub

End Class
