' Writes country-specific report sections onto the shared page frame: a suggested precamber block,
' the evidence of the second bearing way, and a notice with two mark images.
' PrintSecondLoadCapacity may draw a geometry graphic, then hands each laying section to
' printEvidence, which passes each segment to printLayingSectionSegmentInfo, which picks one
' printPayloadReduction method by the token's MainType. All output goes through _PageFrame, whose
' current row and Y position advance with every written row, so call order is print order. Model,
' selection and services are fetched from ServiceContainer at print time; PrintPreCamper refreshes
' the inherited locAppMeasureUnit before formatting lengths.
Imports FentaVan.Extensions
Imports SellaVia
Imports SellaVia.Common
Imports HIT.Project

<HitSpecificPrinting(1, "All", "NL HIT2")>
Public Class SpecificPrinting_HIT2_NL
    Inherits SpecificPrinting_HIT2_DIN1045_1
    ''' <summary>
    ''' Hands the service provider to the base class. Every later lookup of the view model, the
    ''' selection, the graphic service and the measurement service goes through the inherited
    ''' ServiceContainer, so these services are resolved only when printing runs, not at
    ''' construction.
    ''' </summary>
    Public Sub New(serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub
    ''' <summary>
    ''' Prints the suggested slab precamber only when the model's geometry case is "Case2". For
    ''' every other case the method writes nothing and leaves the page frame untouched. Two values
    ''' can appear: the precamber stored on the selection and, when combination results exist in
    ''' CombiFz, a slab value taken from those results.
    ''' </summary>
    Public Overrides Sub PrintPreCamper(g As Drawing.Graphics, Page As Integer)
        ' The view model is cast to HitPosition, so a model of any other type makes CType throw
        ' InvalidCastException before anything is printed.
        If CType(ServiceContainer.GetService(Of IViewController).Model, HitPosition).Geometry.GeometryCase = "Case2" Then
            ' Refreshes the inherited unit field before any length is formatted below. The service
            ' registered as IMeasureUnitService is cast to IHitMeasurementService, and the cast
            ' throws if it does not implement that interface. Its MainLinearUnit, that unit's
            ' symbol and its number format drive both value rows.
            locAppMeasureUnit = CType(ServiceContainer.GetService(GetType(IMeasureUnitService)), HIT.Project.IHitMeasurementService)
            Dim hitSelection = ServiceContainer.GetService(Of Contract.IHitSelection)
            Dim p = PageFrame
            ' Called before any row of this block is written, so a page change, if one happens,
            ' comes ahead of the blank row, the heading and the value rows rather than between
            ' them.
            NewPageIfAvailableSpaceIsTooSmall(4, 0)
            p.OutTextRow(False)

            p.OutTextRowf(g, String.Format("</UNL/{0}/>", My.Resources.SpecificPrintingRes.SuggestedSlabPrecamber))
            ' Selection row: the label, a tab to _TabStop, the name returned by TVName.getName
            ' with a </bot/> suffix, then the value. PreCamber is read in millimetres, converted
            ' to the main linear unit, formatted with that unit's own format string and followed
            ' by its symbol; with millimetres as main unit, a precamber of 12 prints as 12
            ' followed by the millimetre symbol.
            p.OutTextRowf(g, String.Format("{1}</TAB/{0}/>{2} = {3} {4}", _TabStop, My.Resources.SpecificPrintingRes.DueToHITElement, String.Format("{0} </bot/HIT/>", TVName.getName("ü")), Global.SellaVia.Measurement.Linear.Convert(hitSelection.PreCamber, Global.SellaVia.Measurement.Linear.mm, locAppMeasureUnit.MainLinearUnit).ToString(locAppMeasureUnit.Format(locAppMeasureUnit.MainLinearUnit)), locAppMeasureUnit.MainLinearUnit.Symbol))

            ' The slab row depends on the FEM singleton's CombiFz. When it is Nothing no slab row
            ' is printed and the block ends after the selection row.
            If Global.SellaVia.FEM.FiniteElemente.GetInstance.CombiFz IsNot Nothing Then
                ' Combination index 6 is read here, and the combination rule at the same index 6
                ' supplies the formula text printed in brackets after the slab label, so both
                ' indices have to be changed together.
                Dim comb = Global.SellaVia.FEM.FiniteElemente.GetInstance.CombiFz.Combinations(6)
                Dim fl As Double = comb.ExtremValue.Min
                ' Picks the extreme with the larger magnitude. The minimum is kept with its sign
                ' unless the absolute maximum is larger, in which case the absolute maximum
                ' replaces it. Min -0.004 and Max 0.002 give -0.004; Min -0.001 and Max 0.003 give
                ' 0.003; with equal magnitudes the minimum is kept.
                If System.Math.Abs(fl) < System.Math.Abs(comb.ExtremValue.Max) Then fl = System.Math.Abs(comb.ExtremValue.Max)
                ' Unlike the selection row, this value is converted from metres, not millimetres:
                ' fl = -0.004 m prints as -4 when the main unit is millimetres. Argument {5} puts
                ' the combination rule's Formular text in brackets after the label, and {2} reuses
                ' the same name as above with the slab resource as suffix.
                p.OutTextRowf(g, String.Format("{1} ({5})</TAB/{0}/>{2} = {3} {4}", _TabStop, My.Resources.SpecificPrintingRes.DueToSlab, String.Format("{0} </bot/{1}/>", TVName.getName("ü"), My.Resources.SpecificPrintingRes.Slab), Global.SellaVia.Measurement.Linear.Convert(fl, Global.SellaVia.Measurement.Linear.m, locAppMeasureUnit.MainLinearUnit).ToString(locAppMeasureUnit.Format(locAppMeasureUnit.MainLinearUnit)), locAppMeasureUnit.MainLinearUnit.Symbol, Global.SellaVia.FEM.FemBearingList.GetInstance.CombinationRules(6).Formular))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Prints the second bearing way evidence: a heading, then either the disabled notice or the
    ''' resource label BRL0505, an optional geometry graphic, and the per-section evidence rows. The
    ''' disabled check comes after the heading, so the heading is printed even when everything else
    ''' is skipped.
    ''' </summary>
    Public Overrides Sub PrintSecondLoadCapacity(g As Drawing.Graphics, Page As Integer)
        With _PageFrame
            .OutTextRow(False)
            Dim y, x As Single
            Dim pos = CType(ServiceContainer.GetService(Of IViewController).Model, HitPosition)
            Dim hitSelection = ServiceContainer.GetService(Of Contract.IHitSelection)
            ' With RowOfPage at 11 or more the section begins on a new page; at 10 or less it
            ' continues where the frame stands.
            If .RowOfPage > 10 Then .NewPage()
            .OutTextRowf(g, String.Format("</UNL/{0}/>", My.Resources.SpecificPrintingRes.Evidence2ndBearingWay))

            ' When the position's general statements switch the second bearing way off, only the
            ' notice row is printed and the method returns, so no label, graphic or laying section
            ' evidence follows.
            If Not pos.GeneralStatements.With2ndBearingway Then
                .OutTextRow(g, My.Resources.SpecificPrintingRes.EvidenceOfThe2ndBearingWayWasManuallyDisabledAndMust)
                Exit Sub
            End If

            ' printString is the inherited helper; the bold markup wraps the localized text from
            ' resource BRL0505.
            printString(g, "</BOLD/{0}/>", My.Resources.SpecificPrintingRes.BRL0505)
            .OutTextRow(False)
            '-------------------------------------------------------------------------------------
            'Grafik Geometrie & Verlegeabschnitte
            '-------------------------------------------------------------------------------------
            Select Case pos.Geometry.GeometryCase
                ' Only these five geometry cases get the graphic. Any other case skips the picture
                ' and its 50-unit band as well, so the evidence starts after a single blank row
                ' instead of graphic plus two blank rows.
                Case "Case2", "Case3", "Case4", "Case5", "Case6"
                    'Höhe der Graphik
                    Dim h As Single = 50

                    ' The picture is drawn only when the frame's current row belongs to the page
                    ' now being rendered. On any other page the current Y is still taken, so the
                    ' same 50-unit band is reserved and row positions stay the same whichever page
                    ' is being produced.
                    If .Page = .PageOfRow(.Row) Then
                        x = .ClientBound.Left
                        y = .Current.Y

                        ' A fresh graphic container from GraphicService backs a GeoGraphic, and
                        ' InitPrinting fills it from the "Geometry" prototype. The font,
                        ' background colour and visibility switches are applied after that call,
                        ' on the initialised picture.
                        Dim pic As New HIT.Graphic.GeoGraphic(ServiceContainer.GetService(Of HIT.Graphic.GraphicService).GetNewGraphicContainer())
                        pic.Picture.Viewport.SetMargin(1, 1)
                        pic.InitPrinting("Geometry")  'copy prototype
                        pic.Picture.Viewport.Font = New Font("Arial", 7)
                        pic.Picture.BackColor = Color.White
                        pic.VisibilityController.CutVisibility = False
                        ' Cuts are hidden and laying sections are shown in the printed picture.
                        pic.VisibilityController.LayingSectionVisibility = True

                        ' Places the viewport 5 units in from the client's left edge and 5 units
                        ' narrower, at the current Y and h = 50 high; with a client width of 180
                        ' the picture spans 175 by 50.
                        pic.Picture.Viewport.Size(x + 5, y, .ClientBound.Width - 5, h, False)
                        pic.Picture.Viewport.ColorBlackWhite = Printingoptions.ColorBlackWhite
                        ' Reset runs after the viewport size and colour mode are set and before
                        ' Print. The graphic is disposed right after drawing, since a new one is
                        ' created on every call.
                        pic.Picture.Reset()
                        pic.Picture.Print(g)

                        pic.Dispose()
                    Else
                        y = .Current.Y

                    End If
                    ' Both branches move the frame to y + 50, so the rows after the graphic begin
                    ' below the reserved band whether or not the picture was actually drawn on
                    ' this page.
                    .SetRowAtCurrentY(y + h)
                    .OutTextRow(False)
                Case Else
            End Select

            .OutTextRow(False)
            ' Prints one block per laying section that has elements and a segment-list token, each
            ' labelled with the letter of its list position.
            printEvidence(g, hitSelection)
            printSumElements(g, hitSelection, pos)

        End With
    End Sub
    ''' <summary>
    ''' Walks the selection's laying sections in list order. A section is skipped when its
    ''' ElementList is empty or its Token is not a segment-list token; OrElse stops at the empty
    ''' check, so the token type is not tested for empty sections. Each printed section gets a bold
    ''' heading with its letter, followed by every segment of the token in enumeration order.
    ''' </summary>
    Private Sub printEvidence(ByRef g As Drawing.Graphics, ByRef hitSelection As Contract.IHitSelection)
        With _PageFrame
            For i As Integer = 0 To hitSelection.LayingSelectionList.Count - 1
                ' The letter comes from the list index, not from the number of sections printed:
                ' index 0 gives A and index 2 gives C, so when the section at index 1 is skipped
                ' the headings read A then C.
                Dim a = ChrW(65 + i)
                Dim layingSection As Contract.ILayingSection = hitSelection.LayingSelectionList(i)
                If layingSection.ElementList.Count = 0 OrElse Not TypeOf layingSection.Token Is Contract.ILayingSectionSegmentListToken Then Continue For
                ' Bold heading made of the localized laying-section label, a colon, the letter and
                ' a closing colon.
                .OutTextRowf(g, String.Format("</BOLD/{0}: {1}:/>", My.Resources.SpecificPrintingRes.Layingsection, a))
                ' The cast relies on the TypeOf test above, and the token itself is enumerated to
                ' obtain the segments.
                Dim token = CType(layingSection.Token, Contract.ILayingSectionSegmentListToken)
                For Each layingSectionSegment As Contract.ILayingSectionSegment In token
                    printLayingSectionSegmentInfo(g, layingSectionSegment)
                Next
            Next
        End With
    End Sub
    ''' <summary>
    ''' Prints one segment. Only a segment whose Token is an ILayingSectionNLHIT2Token produces
    ''' output; any other token type leaves the page unchanged. For a matching segment, one bold row
    ''' per sum element shows range, count and type, then a blank row, then the block chosen by
    ''' MainType, always called with tab columns 5 and 85.
    ''' </summary>
    Private Sub printLayingSectionSegmentInfo(ByRef g As Drawing.Graphics, ByVal layingSection As Contract.ILayingSectionSegment)
        With _PageFrame
            If TypeOf layingSection.Token Is Contract.ILayingSectionNLHIT2Token Then
                For i As Integer = 0 To layingSection.SumElementList.Count - 1
                    ' Each entry of SumElementList is cast to IHit2SumElements, and an entry of
                    ' another type makes the cast throw. The same xStart-xEnd range repeats on
                    ' every row: a segment from 0 to 1200 with two sum elements prints two rows
                    ' both starting with 0-1200 mm, each followed by that element's count and
                    ' type.
                    Dim setEl = CType(layingSection.SumElementList(i), Contract.IHit2SumElements)
                    .OutTextRowf(g, String.Format("</TAB[{0}]/></BOLD/{1} {2}-{3} mm {4}x {5}/>", 5, My.Resources.SpecificPrintingRes.from, layingSection.xStart, layingSection.xEnd, setEl.Count.ToString, setEl.Type))
                Next
                .OutTextRow(False)
                ' Dispatches on the token's MainType string. ZV and ZVX share one printer, and DD,
                ' DDL and DVL share another. A MainType matching none of the cases prints nothing
                ' beyond the sum element rows and the blank row above.
                Select Case CType(layingSection.Token, Contract.ILayingSectionNLHIT2Token).MainType
                    Case "MV"
                        'Tragungsverlust
                        printPayloadReductionMVElements(g, layingSection, 5, 85)
                    Case "MD"
                        'Tragungsverlust
                        printPayloadReductionMDElements(g, layingSection, 5, 85)
                    Case "MVX"
                        'Tragungsverlust
                        printPayloadReductionMVXElements(g, layingSection, 5, 85)
                    Case "MVXL"
                        'Tragungsverlust
                        printPayloadReductionMVXLElements(g, layingSection, 5, 85)
                    Case "ZV", "ZVX"
                        'Tragungsverlust
                        printPayloadReductionZVElements(g, layingSection, 5, 85)
                    Case "ZD"
                        'Tragungsverlust
                        printPayloadReductionZDElements(g, layingSection, 5, 85)
                    Case "ZDX"
                        'Tragungsverlust
                        printPayloadReductionZDXElements(g, layingSection, 5, 85)
                    Case "DD", "DDL", "DVL"
                        'Tragungsverlust
                        printPayloadReductionDDElements(g, layingSection, 5, 85)
                End Select
            End If
        End With
    End Sub
    Private Sub printSumElements(ByRef g As Drawing.Graphics, ByRef hitSelection As Contract.IHitSelection, ByRef pos As Project.HitPosition)

    End Sub
    ''' <summary>
    ''' Turns a fraction into the remaining percentage with two decimals: 0.25 returns 75.00, 1
    ''' returns 0.00 and 1.2 returns -20.00, as nothing clamps the result. ToString uses the current
    ''' culture, so the decimal separator follows it.
    ''' </summary>
    Private Function GetProcentAsString(ByRef value As Double) As String
        Return (100 - value * 100).ToString("#0.00")
    End Function

    ''' <summary>
    ''' Prints the MV block for one segment: tension bar row, CSB rows, remaining capacity as moment
    ''' and shear per metre, the stated moment equality, one shear check, then a 102-character rule
    ''' and a blank row. All values come from the segment's token; tab1 indents the bullet text and
    ''' tab2 sets the column of the reduction and capacity values.
    ''' </summary>
    Private Sub printPayloadReductionMVElements(ByRef g As Drawing.Graphics, layingSection As Contract.ILayingSectionSegment, tab1 As Integer, tab2 As Integer)
        With _PageFrame
            Dim row1 = String.Empty
            Dim row2 = String.Empty
            Dim value = CType(layingSection.Token, Contract.ILayingSectionNLHIT2Token)

            'Verlegte Stabtraglage
            row1 = String.Format("{0}: {1}</SYM/ {2} />{3}", My.Resources.SpecificPrintingRes.CountOfTensionBars, CStr(value.TensionBarCount), "Æ"c, value.dsTB.ToString(Global.SellaVia.Measurement.Linear.mm, False))
            ' The reduction column repeats the same diameter with one bar fewer than laid, so 6
            ' tension bars give a reduction text starting with 5.
            row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.PayloadsReduction, String.Format("{0}</SYM/ {1} />{2}", CStr(value.TensionBarCount - 1), "Æ"c, value.dsTB.ToString(Global.SellaVia.Measurement.Linear.mm, False)))
            .OutTextRowf(g, String.Format("</TAB[{0}]/>- {2}</TAB[{1}]/>{3}", tab1, tab2, row1, row2))
            ' CSB_n = 0 selects the single-row form using CSBCount. Any other value prints
            ' separate (+) and (-) rows from CSB_p and CSB_n, and CSBCount is then not shown. Each
            ' CSB reduction is one less than its count and clamped at zero by Math.Max: CSBCount 0
            ' prints 0 CSB, and CSB_p 4 with CSB_n 3 prints reductions of 3 and 2.
            If value.CSB_n = 0 Then
                'Verlegte Stabtraglage
                row1 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.CountOfCSB, CStr(value.CSBCount))
                row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.PayloadsReduction, String.Format("{0} CSB", CStr(System.Math.Max(0, value.CSBCount - 1))))
                .OutTextRowf(g, String.Format("</TAB[{0}]/>- {2}</TAB[{1}]/>{3}", tab1, tab2, row1, row2))
            Else
                'Verlegte Stabtraglage
                row1 = String.Format("{0} (+): {1}", My.Resources.SpecificPrintingRes.CountOfCSB, CStr(value.CSB_p))
                row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.PayloadsReduction, String.Format("{0} CSB (+)", CStr(System.Math.Max(0, value.CSB_p - 1))))
                .OutTextRowf(g, String.Format("</TAB[{0}]/>- {2}</TAB[{1}]/>{3}", tab1, tab2, row1, row2))

                'Verlegte Stabtraglage
                row1 = String.Format("{0} (-): {1}", My.Resources.SpecificPrintingRes.CountOfCSB, CStr(value.CSB_n))
                row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.PayloadsReduction, String.Format("{0} CSB (-)", CStr(System.Math.Max(0, value.CSB_n - 1))))
                .OutTextRowf(g, String.Format("</TAB[{0}]/>- {2}</TAB[{1}]/>{3}", tab1, tab2, row1, row2))
            End If

            .OutTextRow(False)
            ' MRd and VRd are cast to their measurement types and written in kNm and kN with one
            ' decimal; the rows append /m so the values read per metre.
            row1 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.Moment, CType(value.MRd, Global.SellaVia.Measurement.PointMoment).ToString(Global.SellaVia.Measurement.PointMoment.kNm, "#0.0"))
            row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.ShearForce, CType(value.VRd, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"))
            .OutTextRowf(g, String.Format("{2}</TAB[{0}]/>{1}/m", tab2, row1, My.Resources.SpecificPrintingRes.RemainingStructuralCapacityOf2ndBearingWay))
            .OutTextRowf(g, String.Format("</TAB[{0}]/>{1}/m", tab2, row2))

            .OutTextRow(False)
            Dim op As String = ">"
            ' The operator is chosen on values rounded to three decimals in kN, while the printed
            ' numbers use one decimal, so VRd 10.0004 and VEd 10.0001 both round to 10.000 and
            ' give "=". When VRd is smaller, a ratio VEd/VRd of at most 1.0301 replaces "<" with
            ' the SYM #187 markup: VRd 10.000 with VEd 10.250 gives 1.025 and the markup, VEd
            ' 10.400 gives 1.04 and keeps "<". A rounded VRd of 0 with positive VEd gives an
            ' infinite ratio, so "<" stays.
            If System.Math.Round(CType(value.VRd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) > System.Math.Round(CType(value.VEd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) Then
                op = ">"
            ElseIf System.Math.Round(CType(value.VRd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) < System.Math.Round(CType(value.VEd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) Then
                op = "<"
                If System.Math.Round(CType(value.VEd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) / System.Math.Round(CType(value.VRd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) <= 1.0301 Then
                    op = "</SYM/#187/>"
                End If
            Else
                op = "="
            End If
            ' The moment is not compared here: the row states the reduced resistance and the
            ' characteristic effect as one and the same value, MRd.
            .OutTextRowf(g, String.Format("{0}: m</BOT/R,d,red/> = m</BOT/E,k/> = {1}/m", My.Resources.SpecificPrintingRes.defined, CType(value.MRd, Global.SellaVia.Measurement.PointMoment).ToString(Global.SellaVia.Measurement.PointMoment.kNm, "#0.0")))
            .OutTextRowf(g, String.Format("v</BOT/R,d,red/> = {0}/m {2} {1}/m = v</BOT/E,k/>", CType(value.VRd, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"), CType(value.VEd, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"), op))
            ' The 102-character underscore rule and the blank row close the block, separating it
            ' from the next segment's rows.
            .OutTextRow(g, New String("_"c, 102))
            .OutTextRow(False)
        End With
    End Sub
    ''' <summary>
    ''' Prints the MD block. Bar rows, CSB rows and the moment line follow the MV layout, but the
    ''' capacity lists maximum shear VRd and minimum shear VRd_n, and both sides are checked: VRd
    ''' against VEd and VRd_n against VEd_n.
    ''' </summary>
    Private Sub printPayloadReductionMDElements(g As Drawing.Graphics, layingSection As Contract.ILayingSectionSegment, tab1 As Integer, tab2 As Integer)
        With _PageFrame
            Dim row1 = String.Empty
            Dim row2 = String.Empty
            Dim value = CType(layingSection.Token, Contract.ILayingSectionNLHIT2Token)

            'Verlegte Stabtraglage
            row1 = String.Format("{0}: {1}</SYM/ {2} />{3}", My.Resources.SpecificPrintingRes.CountOfTensionBars, CStr(value.TensionBarCount), "Æ"c, value.dsTB.ToString(Global.SellaVia.Measurement.Linear.mm, False))
            row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.PayloadsReduction, String.Format("{0}</SYM/ {1} />{2}", CStr(value.TensionBarCount - 1), "Æ"c, value.dsTB.ToString(Global.SellaVia.Measurement.Linear.mm, False)))
            .OutTextRowf(g, String.Format("</TAB[{0}]/>- {2}</TAB[{1}]/>{3}", tab1, tab2, row1, row2))
            If value.CSB_n = 0 Then
                'Verlegte Stabtraglage
                row1 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.CountOfCSB, CStr(value.CSBCount))
                row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.PayloadsReduction, String.Format("{0} CSB", CStr(System.Math.Max(0, value.CSBCount - 1))))
                .OutTextRowf(g, String.Format("</TAB[{0}]/>- {2}</TAB[{1}]/>{3}", tab1, tab2, row1, row2))
            Else
                'Verlegte Stabtraglage
                row1 = String.Format("{0} (+): {1}", My.Resources.SpecificPrintingRes.CountOfCSB, CStr(value.CSB_p))
                row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.PayloadsReduction, String.Format("{0} CSB (+)", CStr(System.Math.Max(0, value.CSB_p - 1))))
                .OutTextRowf(g, String.Format("</TAB[{0}]/>- {2}</TAB[{1}]/>{3}", tab1, tab2, row1, row2))

                'Verlegte Stabtraglage
                row1 = String.Format("{0} (-): {1}", My.Resources.SpecificPrintingRes.CountOfCSB, CStr(value.CSB_n))
                row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.PayloadsReduction, String.Format("{0} CSB (-)", CStr(System.Math.Max(0, value.CSB_n - 1))))
                .OutTextRowf(g, String.Format("</TAB[{0}]/>- {2}</TAB[{1}]/>{3}", tab1, tab2, row1, row2))
            End If

            .OutTextRow(False)
            row1 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.Moment, CType(value.MRd, Global.SellaVia.Measurement.PointMoment).ToString(Global.SellaVia.Measurement.PointMoment.kNm, "#0.0"))
            row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.MaxShearForce, CType(value.VRd, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"))
            ' VRd_n is printed with its sign here; only the check further down works on its
            ' magnitude.
            Dim row3 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.MinShearForce, CType(value.VRd_n, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"))
            .OutTextRowf(g, String.Format("{2}</TAB[{0}]/>{1}/m", tab2, row1, My.Resources.SpecificPrintingRes.RemainingStructuralCapacityOf2ndBearingWay))
            .OutTextRowf(g, String.Format("</TAB[{0}]/>{1}/m", tab2, row2))
            .OutTextRowf(g, String.Format("</TAB[{0}]/>{1}/m", tab2, row3))

            .OutTextRow(False)
            .OutTextRowf(g, String.Format("{0}: m</BOT/R,d,red/> = m</BOT/E,k/> = {1}/m", My.Resources.SpecificPrintingRes.defined, CType(value.MRd, Global.SellaVia.Measurement.PointMoment).ToString(Global.SellaVia.Measurement.PointMoment.kNm, "#0.0")))
            Dim op As String = ">"
            ' Maximum shear check with the same three-decimal rounding and 1.0301 ratio as in the
            ' MV block; VRd and VEd keep their signs here, unlike the minimum side below.
            If System.Math.Round(CType(value.VRd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) > System.Math.Round(CType(value.VEd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) Then
                op = ">"
            ElseIf System.Math.Round(CType(value.VRd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) < System.Math.Round(CType(value.VEd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) Then
                op = "<"
                If System.Math.Round(CType(value.VEd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) / System.Math.Round(CType(value.VRd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) <= 1.0301 Then
                    op = "</SYM/#187/>"
                End If
            Else
                op = "="
            End If
            .OutTextRowf(g, String.Format("max v</BOT/R,d,red/> = {0}/m {2} {1}/m = max v</BOT/E,k/>", CType(value.VRd, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"), CType(value.VEd, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"), op))

            op = ">"
            ' The minimum side is compared by magnitude, with Math.Abs applied before rounding:
            ' VRd_n -12.0 against VEd_n -11.5 compares 12.0 with 11.5 and gives ">". The 1.0301
            ' ratio is applied to the magnitudes in the same way, and a rounded magnitude of 0 for
            ' VRd_n with a non-zero VEd_n leaves "<".
            If System.Math.Round(System.Math.Abs(CType(value.VRd_n, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN)), 3) > System.Math.Round(System.Math.Abs(CType(value.VEd_n, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN)), 3) Then
                op = ">"
            ElseIf System.Math.Round(System.Math.Abs(CType(value.VRd_n, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN)), 3) < System.Math.Round(System.Math.Abs(CType(value.VEd_n, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN)), 3) Then
                op = "<"
                If System.Math.Round(System.Math.Abs(CType(value.VEd_n, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN)), 3) / System.Math.Round(System.Math.Abs(CType(value.VRd_n, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN)), 3) <= 1.0301 Then
                    op = "</SYM/#187/>"
                End If
            Else
                op = "="
            End If
            ' Both values are printed with their signs between vertical bars, which marks that the
            ' operator between them was chosen on magnitudes.
            .OutTextRowf(g, String.Format("min v</BOT/R,d,red/> = |{0}/m| {2} |{1}/m| = min v</BOT/E,k/>", CType(value.VRd_n, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"), CType(value.VEd_n, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"), op))
            .OutTextRow(g, New String("_"c, 102))
            .OutTextRow(False)
        End With
    End Sub
    ''' <summary>
    ''' Prints the ZV block, also used for ZVX. Shear bars (ShearBarCount, dsSB) take the place of
    ''' tension bars, the CSB rows follow the same rule as the MV block, and the capacity and check
    ''' cover shear only, with no moment row or moment line.
    ''' </summary>
    Private Sub printPayloadReductionZVElements(g As Drawing.Graphics, layingSection As Contract.ILayingSectionSegment, tab1 As Integer, tab2 As Integer)
        With _PageFrame
            Dim row1 = String.Empty
            Dim row2 = String.Empty
            Dim value = CType(layingSection.Token, Contract.ILayingSectionNLHIT2Token)

            'Verlegte Stabtraglage
            row1 = String.Format("{0}: {1}</SYM/ {2} />{3}", My.Resources.SpecificPrintingRes.CountOfShearForceBars, CStr(value.ShearBarCount), "Æ"c, value.dsSB.ToString(Global.SellaVia.Measurement.Linear.mm, False))
            row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.PayloadsReduction, String.Format("{0}</SYM/ {1} />{2}", CStr(value.ShearBarCount - 1), "Æ"c, value.dsSB.ToString(Global.SellaVia.Measurement.Linear.mm, False)))
            .OutTextRowf(g, String.Format("</TAB[{0}]/>- {2}</TAB[{1}]/>{3}", tab1, tab2, row1, row2))
            If value.CSB_n = 0 Then
                'Verlegte Stabtraglage
                row1 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.CountOfCSB, CStr(value.CSBCount))
                row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.PayloadsReduction, String.Format("{0} CSB", CStr(System.Math.Max(0, value.CSBCount - 1))))
                .OutTextRowf(g, String.Format("</TAB[{0}]/>- {2}</TAB[{1}]/>{3}", tab1, tab2, row1, row2))
            Else
                'Verlegte Stabtraglage
                row1 = String.Format("{0} (+): {1}", My.Resources.SpecificPrintingRes.CountOfCSB, CStr(value.CSB_p))
                row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.PayloadsReduction, String.Format("{0} CSB (+)", CStr(System.Math.Max(0, value.CSB_p - 1))))
                .OutTextRowf(g, String.Format("</TAB[{0}]/>- {2}</TAB[{1}]/>{3}", tab1, tab2, row1, row2))

                'Verlegte Stabtraglage
                row1 = String.Format("{0} (-): {1}", My.Resources.SpecificPrintingRes.CountOfCSB, CStr(value.CSB_n))
                row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.PayloadsReduction, String.Format("{0} CSB (-)", CStr(System.Math.Max(0, value.CSB_n - 1))))
                .OutTextRowf(g, String.Format("</TAB[{0}]/>- {2}</TAB[{1}]/>{3}", tab1, tab2, row1, row2))
            End If

            .OutTextRow(False)
            row1 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.ShearForce, CType(value.VRd, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"))
            .OutTextRowf(g, String.Format("{2}</TAB[{0}]/>{1}/m", tab2, row1, My.Resources.SpecificPrintingRes.RemainingStructuralCapacityOf2ndBearingWay))

            .OutTextRow(False)
            Dim op As String = ">"
            ' Same three-decimal rounding and 1.0301 ratio as the MV block; VRd against VEd is the
            ' only check printed for ZV and ZVX.
            If System.Math.Round(CType(value.VRd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) > System.Math.Round(CType(value.VEd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) Then
                op = ">"
            ElseIf System.Math.Round(CType(value.VRd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) < System.Math.Round(CType(value.VEd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) Then
                op = "<"
                If System.Math.Round(CType(value.VEd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) / System.Math.Round(CType(value.VRd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) <= 1.0301 Then
                    op = "</SYM/#187/>"
                End If
            Else
                op = "="
            End If
            .OutTextRowf(g, String.Format("v</BOT/R,d,red/> = {0}/m {2} {1}/m = v</BOT/E,k/>", CType(value.VRd, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"), CType(value.VEd, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"), op))
            .OutTextRow(g, New String("_"c, 102))
            .OutTextRow(False)
        End With
    End Sub
    ''' <summary>
    ''' Prints the ZD block: shear bar and CSB rows, then maximum and minimum shear capacity with a
    ''' check on each side, the minimum side compared by magnitude. No moment values appear.
    ''' </summary>
    Private Sub printPayloadReductionZDElements(g As Drawing.Graphics, layingSection As Contract.ILayingSectionSegment, tab1 As Integer, tab2 As Integer)
        With _PageFrame
            Dim row1 = String.Empty
            Dim row2 = String.Empty
            Dim value = CType(layingSection.Token, Contract.ILayingSectionNLHIT2Token)

            'Verlegte Stabtraglage
            row1 = String.Format("{0}: {1}</SYM/ {2} />{3}", My.Resources.SpecificPrintingRes.CountOfShearForceBars, CStr(value.ShearBarCount), "Æ"c, value.dsSB.ToString(Global.SellaVia.Measurement.Linear.mm, False))
            row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.PayloadsReduction, String.Format("{0}</SYM/ {1} />{2}", CStr(value.ShearBarCount - 1), "Æ"c, value.dsSB.ToString(Global.SellaVia.Measurement.Linear.mm, False)))
            .OutTextRowf(g, String.Format("</TAB[{0}]/>- {2}</TAB[{1}]/>{3}", tab1, tab2, row1, row2))
            If value.CSB_n = 0 Then
                'Verlegte Stabtraglage
                row1 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.CountOfCSB, CStr(value.CSBCount))
                row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.PayloadsReduction, String.Format("{0} CSB", CStr(System.Math.Max(0, value.CSBCount - 1))))
                .OutTextRowf(g, String.Format("</TAB[{0}]/>- {2}</TAB[{1}]/>{3}", tab1, tab2, row1, row2))
            Else
                'Verlegte Stabtraglage
                row1 = String.Format("{0} (+): {1}", My.Resources.SpecificPrintingRes.CountOfCSB, CStr(value.CSB_p))
                row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.PayloadsReduction, String.Format("{0} CSB (+)", CStr(System.Math.Max(0, value.CSB_p - 1))))
                .OutTextRowf(g, String.Format("</TAB[{0}]/>- {2}</TAB[{1}]/>{3}", tab1, tab2, row1, row2))

                'Verlegte Stabtraglage
                row1 = String.Format("{0} (-): {1}", My.Resources.SpecificPrintingRes.CountOfCSB, CStr(value.CSB_n))
                row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.PayloadsReduction, String.Format("{0} CSB (-)", CStr(System.Math.Max(0, value.CSB_n - 1))))
                .OutTextRowf(g, String.Format("</TAB[{0}]/>- {2}</TAB[{1}]/>{3}", tab1, tab2, row1, row2))
            End If

            .OutTextRow(False)
            row1 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.MaxShearForce, CType(value.VRd, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"))
            Dim row3 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.MinShearForce, CType(value.VRd_n, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"))
            .OutTextRowf(g, String.Format("{2}</TAB[{0}]/>{1}/m", tab2, row1, My.Resources.SpecificPrintingRes.RemainingStructuralCapacityOf2ndBearingWay))
            .OutTextRowf(g, String.Format("</TAB[{0}]/>{1}/m", tab2, row3))

            .OutTextRow(False)
            Dim op As String = ">"
            ' Maximum shear check on signed values, same rounding and ratio rule as elsewhere.
            If System.Math.Round(CType(value.VRd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) > System.Math.Round(CType(value.VEd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) Then
                op = ">"
            ElseIf System.Math.Round(CType(value.VRd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) < System.Math.Round(CType(value.VEd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) Then
                op = "<"
                If System.Math.Round(CType(value.VEd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) / System.Math.Round(CType(value.VRd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) <= 1.0301 Then
                    op = "</SYM/#187/>"
                End If
            Else
                op = "="
            End If
            .OutTextRowf(g, String.Format("max v</BOT/R,d,red/> = {0}/m {2} {1}/m = max v</BOT/E,k/>", CType(value.VRd, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"), CType(value.VEd, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"), op))

            op = ">"
            ' Minimum shear check on magnitudes, as in the MD block.
            If System.Math.Round(System.Math.Abs(CType(value.VRd_n, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN)), 3) > System.Math.Round(System.Math.Abs(CType(value.VEd_n, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN)), 3) Then
                op = ">"
            ElseIf System.Math.Round(System.Math.Abs(CType(value.VRd_n, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN)), 3) < System.Math.Round(System.Math.Abs(CType(value.VEd_n, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN)), 3) Then
                op = "<"
                If System.Math.Round(System.Math.Abs(CType(value.VEd_n, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN)), 3) / System.Math.Round(System.Math.Abs(CType(value.VRd_n, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN)), 3) <= 1.0301 Then
                    op = "</SYM/#187/>"
                End If
            Else
                op = "="
            End If
            .OutTextRowf(g, String.Format("min v</BOT/R,d,red/> = |{0}/m| {2} |{1}/m| = min v</BOT/E,k/>", CType(value.VRd_n, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"), CType(value.VEd_n, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"), op))
            .OutTextRow(g, New String("_"c, 102))
            .OutTextRow(False)
        End With
    End Sub
    ''' <summary>
    ''' Prints the block shared by DD, DDL and DVL. It lists tension bars and shear bars but no CSB
    ''' rows, shows four capacity values (max and min moment, max and min shear) and runs four
    ''' checks, making it the only printer here that compares moment resistance with MEd and MEd_n
    ''' instead of stating them equal.
    ''' </summary>
    Private Sub printPayloadReductionDDElements(g As Drawing.Graphics, layingSection As Contract.ILayingSectionSegment, tab1 As Integer, tab2 As Integer)
        With _PageFrame
            Dim row1 = String.Empty
            Dim row2 = String.Empty
            Dim value = CType(layingSection.Token, Contract.ILayingSectionNLHIT2Token)

            'Verlegte Stabtraglage
            row1 = String.Format("{0}: {1}</SYM/ {2} />{3}", My.Resources.SpecificPrintingRes.CountOfTensionBars, CStr(value.TensionBarCount), "Æ"c, value.dsTB.ToString(Global.SellaVia.Measurement.Linear.mm, False))
            row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.PayloadsReduction, String.Format("{0}</SYM/ {1} />{2}", CStr(value.TensionBarCount - 1), "Æ"c, value.dsTB.ToString(Global.SellaVia.Measurement.Linear.mm, False)))
            .OutTextRowf(g, String.Format("</TAB[{0}]/>- {2}</TAB[{1}]/>{3}", tab1, tab2, row1, row2))

            'Verlegte Stabtraglage
            row1 = String.Format("{0}: {1}</SYM/ {2} />{3}", My.Resources.SpecificPrintingRes.CountOfShearForceBars, CStr(value.ShearBarCount), "Æ"c, value.dsSB.ToString(Global.SellaVia.Measurement.Linear.mm, False))
            ' Shear bar row after the tension bar row; both reductions are the count minus one
            ' with the same diameter.
            row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.PayloadsReduction, String.Format("{0}</SYM/ {1} />{2}", CStr(value.ShearBarCount - 1), "Æ"c, value.dsSB.ToString(Global.SellaVia.Measurement.Linear.mm, False)))
            .OutTextRowf(g, String.Format("</TAB[{0}]/>- {2}</TAB[{1}]/>{3}", tab1, tab2, row1, row2))

            .OutTextRow(False)
            row1 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.MaxMoment, CType(value.MRd, Global.SellaVia.Measurement.PointMoment).ToString(Global.SellaVia.Measurement.PointMoment.kNm, "#0.0"))
            ' MRd_n fills the minimum moment row and is printed with its sign.
            Dim row1_1 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.MinMoment, CType(value.MRd_n, Global.SellaVia.Measurement.PointMoment).ToString(Global.SellaVia.Measurement.PointMoment.kNm, "#0.0"))
            row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.MaxShearForce, CType(value.VRd, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"))
            Dim row3 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.MinShearForce, CType(value.VRd_n, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"))
            .OutTextRowf(g, String.Format("{2}</TAB[{0}]/>{1}/m", tab2, row1, My.Resources.SpecificPrintingRes.RemainingStructuralCapacityOf2ndBearingWay))
            .OutTextRowf(g, String.Format("</TAB[{0}]/>{1}/m", tab2, row1_1))
            .OutTextRowf(g, String.Format("</TAB[{0}]/>{1}/m", tab2, row2))
            .OutTextRowf(g, String.Format("</TAB[{0}]/>{1}/m", tab2, row3))

            .OutTextRow(False)
            Dim op As String = ">"
            ' Maximum moment check in kNm with the same rounding and ratio rule as the shear
            ' checks: MRd 25.000 against MEd 25.500 gives a ratio of 1.02 and the SYM markup,
            ' while MEd 26.000 gives 1.04 and keeps "<".
            If System.Math.Round(CType(value.MRd, Global.SellaVia.Measurement.PointMoment).Value(Global.SellaVia.Measurement.PointMoment.kNm), 3) > System.Math.Round(CType(value.MEd, Global.SellaVia.Measurement.PointMoment).Value(Global.SellaVia.Measurement.PointMoment.kNm), 3) Then
                op = ">"
            ElseIf System.Math.Round(CType(value.MRd, Global.SellaVia.Measurement.PointMoment).Value(Global.SellaVia.Measurement.PointMoment.kNm), 3) < System.Math.Round(CType(value.MEd, Global.SellaVia.Measurement.PointMoment).Value(Global.SellaVia.Measurement.PointMoment.kNm), 3) Then
                op = "<"
                If System.Math.Round(CType(value.MEd, Global.SellaVia.Measurement.PointMoment).Value(Global.SellaVia.Measurement.PointMoment.kNm), 3) / System.Math.Round(CType(value.MRd, Global.SellaVia.Measurement.PointMoment).Value(Global.SellaVia.Measurement.PointMoment.kNm), 3) <= 1.0301 Then
                    op = "</SYM/#187/>"
                End If
            Else
                op = "="
            End If
            .OutTextRowf(g, String.Format("max m</BOT/R,d,red/> = {0}/m {2} {1}/m = max m</BOT/E,k/>", CType(value.MRd, Global.SellaVia.Measurement.PointMoment).ToString(Global.SellaVia.Measurement.PointMoment.kNm, "#0.0"), CType(value.MEd, Global.SellaVia.Measurement.PointMoment).ToString(Global.SellaVia.Measurement.PointMoment.kNm, "#0.0"), op))

            op = ">"
            ' Minimum moment check on magnitudes: MRd_n -8.0 against MEd_n -8.2 compares 8.0 with
            ' 8.2, the ratio 1.025 is within 1.0301, so the markup is printed.
            If System.Math.Round(System.Math.Abs(CType(value.MRd_n, Global.SellaVia.Measurement.PointMoment).Value(Global.SellaVia.Measurement.PointMoment.kNm)), 3) > System.Math.Round(System.Math.Abs(CType(value.MEd_n, Global.SellaVia.Measurement.PointMoment).Value(Global.SellaVia.Measurement.PointMoment.kNm)), 3) Then
                op = ">"
            ElseIf System.Math.Round(System.Math.Abs(CType(value.MRd_n, Global.SellaVia.Measurement.PointMoment).Value(Global.SellaVia.Measurement.PointMoment.kNm)), 3) < System.Math.Round(System.Math.Abs(CType(value.MEd_n, Global.SellaVia.Measurement.PointMoment).Value(Global.SellaVia.Measurement.PointMoment.kNm)), 3) Then
                op = "<"
                If System.Math.Round(System.Math.Abs(CType(value.MEd_n, Global.SellaVia.Measurement.PointMoment).Value(Global.SellaVia.Measurement.PointMoment.kNm)), 3) / System.Math.Round(System.Math.Abs(CType(value.MRd_n, Global.SellaVia.Measurement.PointMoment).Value(Global.SellaVia.Measurement.PointMoment.kNm)), 3) <= 1.0301 Then
                    op = "</SYM/#187/>"
                End If
            Else
                op = "="
            End If
            .OutTextRowf(g, String.Format("min m</BOT/R,d,red/> = |{0}/m| {2} |{1}/m| = min m</BOT/E,k/>", CType(value.MRd_n, Global.SellaVia.Measurement.PointMoment).ToString(Global.SellaVia.Measurement.PointMoment.kNm, "#0.0"), CType(value.MEd_n, Global.SellaVia.Measurement.PointMoment).ToString(Global.SellaVia.Measurement.PointMoment.kNm, "#0.0"), op))

            op = ">"
            ' The maximum and minimum shear checks repeat the MD pattern; op is reset before each
            ' check and then set by one of the three branches.
            If System.Math.Round(CType(value.VRd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) > System.Math.Round(CType(value.VEd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) Then
                op = ">"
            ElseIf System.Math.Round(CType(value.VRd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) < System.Math.Round(CType(value.VEd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) Then
                op = "<"
                If System.Math.Round(CType(value.VEd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) / System.Math.Round(CType(value.VRd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) <= 1.0301 Then
                    op = "</SYM/#187/>"
                End If
            Else
                op = "="
            End If
            .OutTextRowf(g, String.Format("max v</BOT/R,d,red/> = {0}/m {2} {1}/m = max v</BOT/E,k/>", CType(value.VRd, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"), CType(value.VEd, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"), op))

            op = ">"
            If System.Math.Round(System.Math.Abs(CType(value.VRd_n, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN)), 3) > System.Math.Round(System.Math.Abs(CType(value.VEd_n, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN)), 3) Then
                op = ">"
            ElseIf System.Math.Round(System.Math.Abs(CType(value.VRd_n, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN)), 3) < System.Math.Round(System.Math.Abs(CType(value.VEd_n, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN)), 3) Then
                op = "<"
                If System.Math.Round(System.Math.Abs(CType(value.VEd_n, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN)), 3) / System.Math.Round(System.Math.Abs(CType(value.VRd_n, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN)), 3) <= 1.0301 Then
                    op = "</SYM/#187/>"
                End If
            Else
                op = "="
            End If
            .OutTextRowf(g, String.Format("min v</BOT/R,d,red/> = |{0}/m| {2} |{1}/m| = min v</BOT/E,k/>", CType(value.VRd_n, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"), CType(value.VEd_n, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"), op))
            .OutTextRow(g, New String("_"c, 102))
            .OutTextRow(False)
        End With
    End Sub

    ''' <summary>
    ''' Prints the MVX block. Its rows follow the same sequence as the MD block: tension bars, CSB
    ''' rows, moment plus maximum and minimum shear capacity, the stated moment equality, and both
    ''' shear checks with the minimum side compared by magnitude.
    ''' </summary>
    Private Sub printPayloadReductionMVXElements(ByRef g As Drawing.Graphics, layingSection As Contract.ILayingSectionSegment, tab1 As Integer, tab2 As Integer)
        With _PageFrame
            Dim row1 = String.Empty
            Dim row2 = String.Empty
            Dim value = CType(layingSection.Token, Contract.ILayingSectionNLHIT2Token)

            'Verlegte Stabtraglage
            row1 = String.Format("{0}: {1}</SYM/ {2} />{3}", My.Resources.SpecificPrintingRes.CountOfTensionBars, CStr(value.TensionBarCount), "Æ"c, value.dsTB.ToString(Global.SellaVia.Measurement.Linear.mm, False))
            row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.PayloadsReduction, String.Format("{0}</SYM/ {1} />{2}", CStr(value.TensionBarCount - 1), "Æ"c, value.dsTB.ToString(Global.SellaVia.Measurement.Linear.mm, False)))
            .OutTextRowf(g, String.Format("</TAB[{0}]/>- {2}</TAB[{1}]/>{3}", tab1, tab2, row1, row2))
            ' Same CSB rule as the MV block: split into (+) and (-) rows only when CSB_n is
            ' non-zero.
            If value.CSB_n = 0 Then
                'Verlegte Stabtraglage
                row1 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.CountOfCSB, CStr(value.CSBCount))
                row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.PayloadsReduction, String.Format("{0} CSB", CStr(System.Math.Max(0, value.CSBCount - 1))))
                .OutTextRowf(g, String.Format("</TAB[{0}]/>- {2}</TAB[{1}]/>{3}", tab1, tab2, row1, row2))
            Else
                'Verlegte Stabtraglage
                row1 = String.Format("{0} (+): {1}", My.Resources.SpecificPrintingRes.CountOfCSB, CStr(value.CSB_p))
                row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.PayloadsReduction, String.Format("{0} CSB (+)", CStr(System.Math.Max(0, value.CSB_p - 1))))
                .OutTextRowf(g, String.Format("</TAB[{0}]/>- {2}</TAB[{1}]/>{3}", tab1, tab2, row1, row2))

                'Verlegte Stabtraglage
                row1 = String.Format("{0} (-): {1}", My.Resources.SpecificPrintingRes.CountOfCSB, CStr(value.CSB_n))
                row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.PayloadsReduction, String.Format("{0} CSB (-)", CStr(System.Math.Max(0, value.CSB_n - 1))))
                .OutTextRowf(g, String.Format("</TAB[{0}]/>- {2}</TAB[{1}]/>{3}", tab1, tab2, row1, row2))
            End If

            .OutTextRow(False)

            row1 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.Moment, CType(value.MRd, Global.SellaVia.Measurement.PointMoment).ToString(Global.SellaVia.Measurement.PointMoment.kNm, "#0.0"))

            row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.MaxShearForce, CType(value.VRd, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"))
            Dim row3 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.MinShearForce, CType(value.VRd_n, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"))

            .OutTextRowf(g, String.Format("{2}</TAB[{0}]/>{1}/m", tab2, row1, My.Resources.SpecificPrintingRes.RemainingStructuralCapacityOf2ndBearingWay))
            .OutTextRowf(g, String.Format("</TAB[{0}]/>{1}/m", tab2, row2))
            .OutTextRowf(g, String.Format("</TAB[{0}]/>{1}/m", tab2, row3))

            .OutTextRow(False)
            ' As in the MV and MD blocks, the moment is not checked; MRd is stated as both
            ' resistance and effect.
            .OutTextRowf(g, String.Format("{0}: m</BOT/R,d,red/> = m</BOT/E,k/> = {1}/m", My.Resources.SpecificPrintingRes.defined, CType(value.MRd, Global.SellaVia.Measurement.PointMoment).ToString(Global.SellaVia.Measurement.PointMoment.kNm, "#0.0")))

            Dim op As String = ">"
            If System.Math.Round(CType(value.VRd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) > System.Math.Round(CType(value.VEd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) Then
                op = ">"
            ElseIf System.Math.Round(CType(value.VRd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) < System.Math.Round(CType(value.VEd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) Then
                op = "<"
                If System.Math.Round(CType(value.VEd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) / System.Math.Round(CType(value.VRd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) <= 1.0301 Then
                    op = "</SYM/#187/>"
                End If
            Else
                op = "="
            End If
            .OutTextRowf(g, String.Format("max v</BOT/R,d,red/> = {0}/m {2} {1}/m = max v</BOT/E,k/>", CType(value.VRd, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"), CType(value.VEd, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"), op))


            op = ">"
            ' Minimum shear check on magnitudes, with the same 1.0301 ratio.
            If System.Math.Round(System.Math.Abs(CType(value.VRd_n, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN)), 3) > System.Math.Round(System.Math.Abs(CType(value.VEd_n, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN)), 3) Then
                op = ">"
            ElseIf System.Math.Round(System.Math.Abs(CType(value.VRd_n, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN)), 3) < System.Math.Round(System.Math.Abs(CType(value.VEd_n, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN)), 3) Then
                op = "<"
                If System.Math.Round(System.Math.Abs(CType(value.VEd_n, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN)), 3) / System.Math.Round(System.Math.Abs(CType(value.VRd_n, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN)), 3) <= 1.0301 Then
                    op = "</SYM/#187/>"
                End If
            Else
                op = "="
            End If
            .OutTextRowf(g, String.Format("min v</BOT/R,d,red/> = |{0}/m| {2} |{1}/m| = min v</BOT/E,k/>", CType(value.VRd_n, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"), CType(value.VEd_n, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"), op))
            .OutTextRow(g, New String("_"c, 102))
            .OutTextRow(False)
        End With
    End Sub

    ''' <summary>
    ''' Prints the MVXL block, which differs from the others in two ways. The capacity rows show
    ''' required values (MEd, VEd, VEd_n) under the required-capacity label instead of resistances,
    ''' and instead of operator checks it prints utilisation percentages of the shear bars and
    ''' tension bars from required over provided areas. Shear bars are listed before tension bars,
    ''' the reverse of the DD block.
    ''' </summary>
    Private Sub printPayloadReductionMVXLElements(ByRef g As Drawing.Graphics, layingSection As Contract.ILayingSectionSegment, tab1 As Integer, tab2 As Integer)
        With _PageFrame
            Dim row1 = String.Empty
            Dim row2 = String.Empty
            Dim value = CType(layingSection.Token, Contract.ILayingSectionNLHIT2Token)

            'Verlegte Stabtraglage
            row1 = String.Format("{0}: {1}</SYM/ {2} />{3}", My.Resources.SpecificPrintingRes.CountOfShearForceBars, CStr(value.ShearBarCount), "Æ"c, value.dsSB.ToString(Global.SellaVia.Measurement.Linear.mm, False))
            row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.PayloadsReduction, String.Format("{0}</SYM/ {1} />{2}", CStr(value.ShearBarCount - 1), "Æ"c, value.dsSB.ToString(Global.SellaVia.Measurement.Linear.mm, False)))
            .OutTextRowf(g, String.Format("</TAB[{0}]/>- {2}</TAB[{1}]/>{3}", tab1, tab2, row1, row2))

            'Verlegte Stabtraglage
            row1 = String.Format("{0}: {1}</SYM/ {2} />{3}", My.Resources.SpecificPrintingRes.CountOfTensionBars, CStr(value.TensionBarCount), "Æ"c, value.dsTB.ToString(Global.SellaVia.Measurement.Linear.mm, False))
            row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.PayloadsReduction, String.Format("{0}</SYM/ {1} />{2}", CStr(value.TensionBarCount - 1), "Æ"c, value.dsTB.ToString(Global.SellaVia.Measurement.Linear.mm, False)))
            .OutTextRowf(g, String.Format("</TAB[{0}]/>- {2}</TAB[{1}]/>{3}", tab1, tab2, row1, row2))

            If value.CSB_n = 0 Then
                'Verlegte Stabtraglage
                row1 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.CountOfCSB, CStr(value.CSBCount))
                row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.PayloadsReduction, String.Format("{0} CSB", CStr(System.Math.Max(0, value.CSBCount - 1))))
                .OutTextRowf(g, String.Format("</TAB[{0}]/>- {2}</TAB[{1}]/>{3}", tab1, tab2, row1, row2))
            Else
                'Verlegte Stabtraglage
                row1 = String.Format("{0} (+): {1}", My.Resources.SpecificPrintingRes.CountOfCSB, CStr(value.CSB_p))
                row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.PayloadsReduction, String.Format("{0} CSB (+)", CStr(System.Math.Max(0, value.CSB_p - 1))))
                .OutTextRowf(g, String.Format("</TAB[{0}]/>- {2}</TAB[{1}]/>{3}", tab1, tab2, row1, row2))

                'Verlegte Stabtraglage
                row1 = String.Format("{0} (-): {1}", My.Resources.SpecificPrintingRes.CountOfCSB, CStr(value.CSB_n))
                row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.PayloadsReduction, String.Format("{0} CSB (-)", CStr(System.Math.Max(0, value.CSB_n - 1))))
                .OutTextRowf(g, String.Format("</TAB[{0}]/>- {2}</TAB[{1}]/>{3}", tab1, tab2, row1, row2))
            End If

            .OutTextRow(False)
            ' These are effect values: the moment row reads MEd, not MRd, and the shear rows read
            ' VEd and VEd_n.
            row1 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.Moment, CType(value.MEd, Global.SellaVia.Measurement.PointMoment).ToString(Global.SellaVia.Measurement.PointMoment.kNm, "#0.0"))
            row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.MaxShearForce, CType(value.VEd, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"))
            Dim row3 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.MinShearForce, CType(value.VEd_n, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"))
            .OutTextRowf(g, String.Format("{2}</TAB[{0}]/>{1}/m", tab2, row1, My.Resources.SpecificPrintingRes.RequiredStructuralCapacityOf2ndBearingWay))
            .OutTextRowf(g, String.Format("</TAB[{0}]/>{1}/m", tab2, row2))
            .OutTextRowf(g, String.Format("</TAB[{0}]/>{1}/m", tab2, row3))

            .OutTextRow(False)
            ' Shear bar utilisation is AsSreq over AsSprov after casting both to Surface. The
            ' 0.00% format multiplies by 100: 3.2 over 4.0 gives 0.8 and prints 80.00%, and a
            ' ratio of 1.05 prints 105.00%.
            Dim util As Double = CType(value.AsSreq, Global.SellaVia.Measurement.Surface) / CType(value.AsSprov, Global.SellaVia.Measurement.Surface)
            .OutTextRowf(g, String.Format("{0}: {1:0.00%}", My.Resources.SpecificPrintingRes.MaxUtilizationOfTheShearForceBars, util))

            'UTIL Zugstäbe:
            util = System.Math.Max(CType(value.AsTreq, Global.SellaVia.Measurement.Surface) / CType(value.AsTprov, Global.SellaVia.Measurement.Surface), CType(value.AsTreq_n, Global.SellaVia.Measurement.Surface) / CType(value.AsTprov_n, Global.SellaVia.Measurement.Surface))
            .OutTextRowf(g, String.Format("{0}: {1:0.00%}", My.Resources.SpecificPrintingRes.MaxUtilizationOfTheTensionBars, util))
            .OutTextRow(g, New String("_"c, 102))
            .OutTextRow(False)
        End With
    End Sub
    ''' <summary>
    ''' Prints the ZDX block; its rows match the ZD block: shear bars, CSB rows, maximum and minimum
    ''' shear capacity, and a check on each side with the minimum compared by magnitude.
    ''' </summary>
    Private Sub printPayloadReductionZDXElements(g As Drawing.Graphics, layingSection As Contract.ILayingSectionSegment, tab1 As Integer, tab2 As Integer)
        With _PageFrame
            Dim row1 = String.Empty
            Dim row2 = String.Empty
            Dim value = CType(layingSection.Token, Contract.ILayingSectionNLHIT2Token)

            'Verlegte Stabtraglage
            row1 = String.Format("{0}: {1}</SYM/ {2} />{3}", My.Resources.SpecificPrintingRes.CountOfShearForceBars, CStr(value.ShearBarCount), "Æ"c, value.dsSB.ToString(Global.SellaVia.Measurement.Linear.mm, False))
            row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.PayloadsReduction, String.Format("{0}</SYM/ {1} />{2}", CStr(value.ShearBarCount - 1), "Æ"c, value.dsSB.ToString(Global.SellaVia.Measurement.Linear.mm, False)))
            .OutTextRowf(g, String.Format("</TAB[{0}]/>- {2}</TAB[{1}]/>{3}", tab1, tab2, row1, row2))
            If value.CSB_n = 0 Then
                'Verlegte Stabtraglage
                row1 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.CountOfCSB, CStr(value.CSBCount))
                row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.PayloadsReduction, String.Format("{0} CSB", CStr(System.Math.Max(0, value.CSBCount - 1))))
                .OutTextRowf(g, String.Format("</TAB[{0}]/>- {2}</TAB[{1}]/>{3}", tab1, tab2, row1, row2))
            Else
                'Verlegte Stabtraglage
                row1 = String.Format("{0} (+): {1}", My.Resources.SpecificPrintingRes.CountOfCSB, CStr(value.CSB_p))
                row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.PayloadsReduction, String.Format("{0} CSB (+)", CStr(System.Math.Max(0, value.CSB_p - 1))))
                .OutTextRowf(g, String.Format("</TAB[{0}]/>- {2}</TAB[{1}]/>{3}", tab1, tab2, row1, row2))

                'Verlegte Stabtraglage
                row1 = String.Format("{0} (-): {1}", My.Resources.SpecificPrintingRes.CountOfCSB, CStr(value.CSB_n))
                row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.PayloadsReduction, String.Format("{0} CSB (-)", CStr(System.Math.Max(0, value.CSB_n - 1))))
                .OutTextRowf(g, String.Format("</TAB[{0}]/>- {2}</TAB[{1}]/>{3}", tab1, tab2, row1, row2))
            End If

            .OutTextRow(False)
            row1 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.MaxShearForce, CType(value.VRd, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"))
            ' Here row2 carries the minimum shear; the printed order, maximum then minimum, is the
            ' same as in the ZD block.
            row2 = String.Format("{0}: {1}", My.Resources.SpecificPrintingRes.MinShearForce, CType(value.VRd_n, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"))
            .OutTextRowf(g, String.Format("{2}</TAB[{0}]/>{1}/m", tab2, row1, My.Resources.SpecificPrintingRes.RemainingStructuralCapacityOf2ndBearingWay))
            .OutTextRowf(g, String.Format("</TAB[{0}]/>{1}/m", tab2, row2))

            .OutTextRow(False)
            Dim op As String = ">"
            If System.Math.Round(CType(value.VRd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) > System.Math.Round(CType(value.VEd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) Then
                op = ">"
            ElseIf System.Math.Round(CType(value.VRd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) < System.Math.Round(CType(value.VEd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) Then
                op = "<"
                If System.Math.Round(CType(value.VEd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) / System.Math.Round(CType(value.VRd, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN), 3) <= 1.0301 Then
                    op = "</SYM/#187/>"
                End If
            Else
                op = "="
            End If
            .OutTextRowf(g, String.Format("max v</BOT/R,d,red/> = {0}/m {2} {1}/m = max v</BOT/E,k/>", CType(value.VRd, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"), CType(value.VEd, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"), op))

            op = ">"
            ' Minimum shear check on magnitudes, same rule as in the MD block.
            If System.Math.Round(System.Math.Abs(CType(value.VRd_n, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN)), 3) > System.Math.Round(System.Math.Abs(CType(value.VEd_n, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN)), 3) Then
                op = ">"
            ElseIf System.Math.Round(System.Math.Abs(CType(value.VRd_n, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN)), 3) < System.Math.Round(System.Math.Abs(CType(value.VEd_n, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN)), 3) Then
                op = "<"
                If System.Math.Round(System.Math.Abs(CType(value.VEd_n, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN)), 3) / System.Math.Round(System.Math.Abs(CType(value.VRd_n, Global.SellaVia.Measurement.Pointload).Value(Global.SellaVia.Measurement.Pointload.kN)), 3) <= 1.0301 Then
                    op = "</SYM/#187/>"
                End If
            Else
                op = "="
            End If
            .OutTextRowf(g, String.Format("min v</BOT/R,d,red/> = |{0}/m| {2} |{1}/m| = min v</BOT/E,k/>", CType(value.VRd_n, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"), CType(value.VEd_n, Global.SellaVia.Measurement.Pointload).ToString(Global.SellaVia.Measurement.Pointload.kN, "#0.0"), op))
            .OutTextRow(g, New String("_"c, 102))
            .OutTextRow(False)
        End With
    End Sub
    ''' <summary>
    ''' Prints a bold notice wrapped to a narrowed width and places two mark images in the strip
    ''' freed on the right. The strip Right = 20 + 10 + 3 × 5 = 45 units holds a gap, the first
    ''' image, a gap, the second image and a final gap, so the notice wraps short of the images.
    ''' </summary>
    Protected Overrides Sub PrintQualityMarks(g As Drawing.Graphics, Page As Integer)
        Dim frame = _PageFrame
        NewPageIfAvailableSpaceIsTooSmall(5, 1)
        Dim top = frame.Current.Y
        Dim hrow = frame.HeightRow

        Dim width As Single = 20
        ' Keeps the first image's aspect ratio at width 20: a 400 × 200 bitmap gives height 10.
        ' The Integer pixel sizes are divided with the floating-point / operator, so no fraction
        ' is lost before the cast to Single.
        Dim height As Single = CType(width * My.Resources.SpecificPrintingRes.CE_HIT_18_0189.Height / My.Resources.SpecificPrintingRes.CE_HIT_18_0189.Width, Single)

        Dim width1 As Single = 10
        ' Same aspect-ratio rule for the second image at width 10, so the two images can differ in
        ' height.
        Dim height1 As Single = CType(width1 * My.Resources.SpecificPrintingRes.KOMO_K65049.Height / My.Resources.SpecificPrintingRes.KOMO_K65049.Width, Single)

        Dim gap As Single = 5
        Dim Right As Single = width + width1 + 3 * gap

        With frame
            Dim lastClientBound = .ClientBound
            ' The client bound is narrowed by the 45-unit strip only for the notice and restored
            ' right after; without the restore every later row on the page frame would keep the
            ' shorter width.
            .ClientBound = New RectangleF(.ClientBound.X, .ClientBound.Y, .ClientBound.Width - Right, .ClientBound.Height)
            ' OutTextMultiRowf spreads the resource text over as many rows as the narrowed width
            ' needs, each in the bold markup; the frame's current Y after this call is what
            ' positions both images.
            .OutTextMultiRowf(g, My.Resources.PagePrintingResultsRes.TheHITProductRangeIsCoveredBy_NL, "</BOLD/{0}/>")
            .ClientBound = lastClientBound

            Dim r = _PageFrame.Row
            ' The first image's bottom edge sits at Current.Y minus one row height, and its left
            ' edge lies one gap into the reserved strip. With a client area starting at 0 and 180
            ' wide, it spans X 140 to 160.
            Dim rect As New RectangleF(.ClientBound.Left + .ClientBound.Width - Right + gap, .Current.Y - .HeightRow - height, width, height)
            .DrawImage(g, My.Resources.SpecificPrintingRes.CE_HIT_18_0189, rect, False)
            ' The second image starts one gap after the first, at 165 to 175 in the same example,
            ' leaving the last 5 units of the strip empty; its own height is subtracted so both
            ' images share the same bottom edge.
            rect = New RectangleF(rect.X + rect.Width + gap, .Current.Y - .HeightRow - height1, width1, height1)
            .DrawImage(g, My.Resources.SpecificPrintingRes.KOMO_K65049, rect, False)

        End With
    End Sub
End Class
