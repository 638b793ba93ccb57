' Prints the DIN 1045-1 HIT2 sections of a calculation report: the governing moment and shear
' values, a notice when an element fails the moment-to-shear ratio check, the fire-protection
' block with its image, and the site-reinforcement notice. Both DIN classes share one ratio check,
' which runs after the loads are printed and after the load case combinations. Loads print as a
' sequence of rows on the shared page frame, so each method writes at the current row and leaves
' the row after its output. SpecificPrintingDefault prints only fixed placeholder labels.
Imports System.Text.RegularExpressions
Imports FentaVan.Extensions
Imports SellaVia.Common
Imports SellaVia.Measurement
Imports HIT.Contract
Imports HIT.Project
Imports HIT.Project.Contracts

''' <summary>
''' Registered for design code "DIN 1045-1 HIT2" with geometry cases Case1_1, Case1_2 and Case2.
''' </summary>
<HitSpecificPrinting(1, "Case1_1, Case1_2, Case2", "DIN 1045-1 HIT2")>
Public Class SpecificPrinting_HIT2_DIN1045_1
    Inherits SpecificPrintingBase


    Public Sub New(serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
        ' The measure unit service is kept so that PrintLoadsHit2 can convert loads and print the
        ' unit symbols.
        locAppMeasureUnit = serviceContainer.GetService(Of IMeasureUnitService)
    End Sub

    ''' <summary>
    ''' Scans every element of every laying section and prints one notice if any IHit2Element fails
    ''' IsMedVedRatioSuccess. Prints nothing when the selection service or its list is missing, or
    ''' when every element passes.
    ''' </summary>
    Protected Sub PrintIsMedVedRatioSuccess(g As Graphics, Page As Integer)
        With _PageFrame
            Dim res As Boolean = True
            Dim layingSelection = ServiceContainer.GetService(Of IHitSelection)
            Dim hasHit2 As Boolean = False
            If layingSelection IsNot Nothing AndAlso layingSelection.LayingSelectionList IsNot Nothing Then
                For Each layingSec In layingSelection.LayingSelectionList
                    For Each sel In layingSec.ElementList
                        hasHit2 = hasHit2 OrElse TypeOf sel.Element Is IHit2Element

                        If TypeOf sel.Element Is IHit2Element AndAlso Not CType(sel.Element, IHit2Element).IsMedVedRatioSuccess Then
                            'Ein M-V-Verhältnis ist nicht erfüllt
                            res = False
                        End If

                    Next

                Next
                ' The message appears once, however many elements fail.
                If Not res Then
                    .OutTextRow()
                    ' The limit 0.15 is formatted with "0.00" under the current culture, giving
                    ' "0.15" or "0,15".
                    .OutTextMultiRowf(g, String.Format(My.Resources.PagePrintingResultsRes.HIT2_RatioOfMandV, "M</bot/  E,d/>/V</bot/E,d/> > " & 0.15.ToString("0.00")))
                End If
            End If
        End With
    End Sub

    Public Overrides Sub PrintLoads(g As Graphics, Page As Integer)
        ' The base output comes first, and the governing M and V rows are appended below it. This
        ' path calls the three-argument overload directly, so it never prints the ratio notice.
        MyBase.PrintLoads(g, Page)

        ' If the position has no LoadsMassVAndVasM component, the extra rows are skipped.
        Dim loads = CType(Pos.Loads.GetComponent(Of LoadsMassVAndVasM)(), LoadsMassVAndVasM)
        If loads IsNot Nothing Then
            PrintLoadsHit2(g, Page, loads)
        End If
    End Sub

    Protected Overrides Sub PrintLoadsHit2(g As Graphics, Page As Integer)
        Dim loads = CType(Pos.Loads.GetComponent(Of LoadsMassVAndVasM)(), LoadsMassVAndVasM)
        If loads IsNot Nothing Then
            PrintLoadsHit2(g, Page, loads)
        End If

        ' The ratio notice runs whether or not the loads component exists.
        PrintIsMedVedRatioSuccess(g, Page)

    End Sub

    Public Overrides Sub PrintLoadCaseCombinations(g As Graphics, Page As Integer)
        MyBase.PrintLoadCaseCombinations(g, Page)

        ' Appends the ratio notice after the base combinations, so it can appear in both this
        ' section and the loads section.
        PrintIsMedVedRatioSuccess(g, Page)
    End Sub


    Public Overrides Sub PrintAdditionalHints(g As Graphics, Page As Integer)

        With PageFrame
            Dim layingSelection = ServiceContainer.GetService(Of IHitSelection)
            Dim hasHit2 As Boolean = False
            Dim hasHit2_fk As Boolean = False
            Dim hasHit2_fk_lg120 As Boolean = False

            ' The null-conditional means a missing selection service or list skips the hint below,
            ' even when the design code would qualify.
            If layingSelection?.LayingSelectionList IsNot Nothing Then
                For Each layingSec In layingSelection.LayingSelectionList
                    For Each sel In layingSec.ElementList
                        hasHit2 = hasHit2 OrElse TypeOf sel.Element Is IHit2Element
                        If TypeOf sel.Element Is IHit2Element Then
                            With CType(sel.Element, IHit2Element)
                                Dim res = .IsMedVedRatioSuccess
                                hasHit2_fk = hasHit2_fk OrElse String.Equals(.MainType, "FK")
                                If String.Equals(.MainType, "FK") Then
                                    hasHit2_fk_lg120 = hasHit2_fk_lg120 OrElse .Length > 120
                                End If
                            End With
                        End If

                    Next

                Next
                ' The first clause is true whenever the code equals "NL HIT2", so the hint prints
                ' only for design code "NL HIT2" with a geometry case other than "Case1_3".
                If Not (Pos.GeneralStatements.DesignCode = "DIN 1045-1 HIT2" Or Pos.GeneralStatements.DesignCode = "A HIT2" Or Pos.GeneralStatements.DesignCode = "ETA HIT2" Or Pos.GeneralStatements.DesignCode = "US HIT2") AndAlso Pos.GeneralStatements.DesignCode = "NL HIT2" AndAlso Pos.Geometry.GeometryCase <> "Case1_3" Then
                    .OutTextRow()
                    .OutTextMultiRowf(g, My.Resources.PagePrintingResultsRes.TheComplianceWithGeometricalRequirementsOf)
                End If
            End If

        End With

    End Sub


    ''' <summary>
    ''' Drucken der Angabe von Stützen aus Brandschutz
    ''' </summary>
    Public Overrides Sub PrintFireProtection(g As Graphics, Page As Integer)
        With _PageFrame
            .OutTextRow()

            ' With FireProtectionType.NONE, only the blank row above is written.
            If Not (Pos.GeneralStatements.FireProtection.Equals(FireProtectionType.NONE)) Then
                'PrintorNewPage, bevor das Table angefügt wird 
                Me.NewPageIfAvailableSpaceIsTooSmall(7, 1)

                .OutTextRowf(g, String.Format("</UNL/{0}/>", My.Resources.SpecificPrintingRes.FireProtection))

                ' The image is anchored at the left edge of the client area and at the current
                ' vertical position.
                Dim orig As New Point(.Current.X, .Current.Y)
                orig.X = CInt(.ClientBound.X)
                orig.Y = CInt(.Current.Y)

                ' Height the image gets when drawn 20 units wide, which keeps its aspect ratio.
                ' For example, a 200 by 100 image gives 20 × 100 / 200 = 10.
                Dim ratio As Single = 20 * My.Resources.SpecificPrintingRes.FireProtection1.Height / My.Resources.SpecificPrintingRes.FireProtection1.Width

                ' Drawing happens only when the current row lies on the page being rendered. The
                ' row still advances at the end, so the layout is the same on every page.
                If .Page = .PageOfRow(.Row) Then
                    .DrawImage(g, My.Resources.SpecificPrintingRes.FireProtection1, New RectangleF(orig.X, orig.Y, 20, ratio), False)
                    ' The text starts halfway down the image, beside it, with the same offset of
                    ' 20 as the image width.
                    .SetRowAtCurrentY(orig.Y + ratio / 2)
                    .OutTextMultiRowf(g, 20, My.Resources.SpecificPrintingRes.FireResistanceRequirementsText)

                End If

                ' The next row is placed 3 units below the image bottom, whatever height the text
                ' took.
                .SetRowAtCurrentY(orig.Y + ratio + 3)
            End If
        End With
    End Sub


    Public Overrides Sub PrintBuildingSiteReinforcement(g As Graphics, Page As Integer)
        With _PageFrame
            .OutTextRow()

            printString(g, "{0}", My.Resources.SpecificPrintingRes.LayingNecessarySiteReinforcement)

            Dim layingSelection = ServiceContainer.GetService(Of IHitSelection)
            ' check only for one element in all laying sections
            Dim S5BshearAvailableInPos As Boolean = False
            ' Stops at the first match, because one qualifying element is enough to print the
            ' notice.
            For i As Integer = 0 To layingSelection.PosElementList.Count - 1
                ' And binds tighter than Or, so this matches a MainType containing "BQ" whose Type
                ' contains four digits ending in 6 or contains "6/4", or any MainType containing
                ' "VT". For example, BQ with Type "1236" matches. Each test is a substring regex
                ' match.
                If Regex.IsMatch(layingSelection.PosElementList(i).MainType, "BQ") And (Regex.IsMatch(layingSelection.PosElementList(i).Type, "\d\d\d6") Or Regex.IsMatch(layingSelection.PosElementList(i).Type, "6/4")) Or Regex.IsMatch(layingSelection.PosElementList(i).MainType, "VT") Then
                    S5BshearAvailableInPos = True
                    Exit For
                End If
            Next

            If S5BshearAvailableInPos Then
                .OutTextRow()
                .OutTextMultiRowf(g, My.Resources.SpecificPrintingRes.PleaseNoticeThatForUnitsWithBendedShearBar)
            End If

        End With
    End Sub

    Protected Overloads Sub PrintLoadsHit2(g As Graphics, Page As Integer, loads As LoadsMassVAndVasM)
        With PageFrame


            ' Builds labels in the page frame's markup, for example "m</BOT/max/>" for the maximum
            ' moment.
            Dim mminstr As String = String.Format("{0}</BOT/{1}/>", "m", "min")
            Dim mmaxstr As String = String.Format("{0}</BOT/{1}/>", "m", "max")
            Dim vminstr As String = String.Format("{0}</BOT/{1}/>", "v", "min")
            Dim vmaxstr As String = String.Format("{0}</BOT/{1}/>", "v", "max")

            .OutTextRow()
            ' Only the first row carries the underlined heading. Every row tabs to _TabStop, so
            ' the four values line up in one column. Each value is converted to the unit whose
            ' symbol follows it.
            .OutTextRowf(g, String.Format("</UNL/{0}/>:</tab[{1}]/>{2} = {3} {4}", My.Resources.PagePrintingResultsRes.DecisiveForces, _TabStop, mmaxstr, loads.maxM(locAppMeasureUnit.LineMomentUnit), locAppMeasureUnit.LineMomentUnit.Symbol))
            .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2} {3}", _TabStop, mminstr, loads.minM(locAppMeasureUnit.LineMomentUnit), locAppMeasureUnit.LineMomentUnit.Symbol))
            .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2} {3}", _TabStop, vmaxstr, loads.maxV(locAppMeasureUnit.LineloadUnit), locAppMeasureUnit.LineloadUnit.Symbol))
            .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2} {3}", _TabStop, vminstr, loads.minV(locAppMeasureUnit.LineloadUnit), locAppMeasureUnit.LineloadUnit.Symbol))

        End With
    End Sub
End Class

''' <summary>
''' Same design code for geometry cases Case3 to Case6. It overrides nothing, so all output comes
''' from SpecificPrinting_HIT2_DIN1045_1.
''' </summary>
<HitSpecificPrinting(1, "Case3, Case4, Case5, Case6", "DIN 1045-1 HIT2")>
Public Class SpecificPrinting_HIT2_DIN1045_1_ZV
    Inherits SpecificPrinting_HIT2_DIN1045_1
    Public Sub New(serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

End Class

''' <summary>
''' This specific printing should be used only if the countriy of the project is unknown. 
''' This case of country should just drop a place-holder text in print-preview
''' <para/>
''' To add a new country-specific drucken should create a new country type 
''' and inherits from <seealso cref="SpecificPrintingBase"></seealso>
''' </summary>
''' <seealso cref="SpecificPrintingBase"></seealso>
Public Class SpecificPrintingDefault
    Inherits SpecificPrintingBase
    Public Sub New(serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    ''' <summary>
    ''' Each override in this class prints a blank row and then a fixed label naming the section.
    ''' All other sections keep the base output.
    ''' </summary>
    Public Overrides Sub PrintLoads(g As Graphics, Page As Integer)
        With _PageFrame
            .OutTextRow()
            .OutTextRow(g, "PrintLoads - Default")
        End With
    End Sub

    Public Overrides Sub PrintLoadCaseCombinations(g As Graphics, Page As Integer)
        With _PageFrame
            .OutTextRow()
            .OutTextRow(g, "PrintLoadCaseCombinations - Default")
        End With
    End Sub


    Public Overrides Sub PrintLoadCases(g As Graphics, Page As Integer)
        With _PageFrame
            .OutTextRow()
            .OutTextRow(g, "PrintLoadCases - Default")
        End With
    End Sub

    Public Overrides Sub PrintBuildingPhysics(g As Graphics, Page As Integer)
        With _PageFrame
            .OutTextRow()
            .OutTextRow(g, "PrintBuildingPhysics - Default")
        End With
    End Sub

    Public Overrides Sub PrintBuildingSiteReinforcement(g As Graphics, Page As Integer)
        With _PageFrame
            .OutTextRow()
            ' The label names the laying site reinforcement, not the method name.
            .OutTextRow(g, "PrintLayingNecessarySiteReinforcement - Default")
        End With

    End Sub

End Class
