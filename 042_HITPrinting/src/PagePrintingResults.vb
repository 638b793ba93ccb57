' Lays out the printed result report for one position: a logo, the input data (approval header,
' geometry, materials, loads), the chosen elements with their resistance-versus-effect checks, and
' optional load, reaction, FEM and system graphics. ToDraw runs the sections in a fixed order and
' first refreshes _Pos from the case-specific printer, which the drawing routines then read. Every
' section writes through the shared _PageFrame, whose row cursor decides where each line lands and
' carries the position from one block to the next. Pictures are drawn only when the current row
' lies on the page being rendered, but the cursor is advanced either way. Case-dependent blocks
' are delegated to the ISpecificPrinting instance built in the constructor, and values are
' converted and formatted through the measurement service so they follow the configured units.
Imports System.Drawing
Imports System.Reflection
Imports SellaVia.Common
Imports FentaVan.Extensions
Imports HIT.Printing.Fem

Imports Meas = SellaVia.Measurement

''' <summary>
''' Druckt das aktuelle Ergebnis
''' </summary>
Public Class PagePrintingResults
    Inherits PagePrintingBase

    ''' <summary>
    ''' Print options passed to the constructor: section flags (Input, CalculationResults,
    ''' LongCalculationResults), the Graphic bit set that DrawGraphics tests, and the colour and fax
    ''' settings that each graphic viewport copies before printing. The two overridden properties
    ''' read and write this object directly.
    ''' </summary>
    Private _PrintOptions As ResultPrintOption
    ''' <summary>
    ''' Position being printed. It is assigned only at the start of ToDraw from
    ''' _SpecificPrinting.Position, so the Draw routines read whatever position the case printer
    ''' reports and must not run before ToDraw has set it.
    ''' </summary>
    Private _Pos As Project.HitPosition
    ''' <summary>
    ''' Case-specific printer chosen by SpecificPrintingFactory from the options. It supplies the
    ''' position and prints the quality marks, the load listings and the closing hint sections, all
    ''' into the same frame as this class.
    ''' </summary>
    Private _SpecificPrinting As ISpecificPrinting = Nothing

    ''' <summary>
    ''' Tab position of the value column in the input section (geometry values, materials,
    ''' spring-constant values). The constructor also hands it to the case printer, so both print
    ''' values in the same column.
    ''' </summary>
    Private _TabStop As Integer = 100
    ''' <summary>
    ''' Narrower tab position used for the element list, the spring-constant label rows and the
    ''' static-force printer shown when the calculation has no solution.
    ''' </summary>
    Private _Tabstop2 As Integer = 50
    ''' <summary>
    ''' Calculation service. Only Status.OK is read, to decide whether ToDraw inserts the
    ''' no-solution notice.
    ''' </summary>
    Private _Calculation As Contract.ICalculation

    ''' <summary>
    ''' Supplies the symbol name and subscript index for the Cvz and Cm spring constants printed in
    ''' the input section.
    ''' </summary>
    Protected TVName As Contract.ITVName
    ''' <summary>
    ''' Measurement service cast to the project interface. It provides the configured units (slab,
    ''' main, hHIT, line load, point load, moments, stiffness) and formats values by variable id, so
    ''' printed numbers and symbols follow the user's unit settings.
    ''' </summary>
    Protected locAppMeasureUnit As Project.IHitMeasurementService

    ''' <summary>
    ''' Forwards to _PrintOptions, so a value set through the page is the one that DrawInput and the
    ''' graphic routines copy into each viewport's ColorBlackWhite.
    ''' </summary>
    Public Overrides Property ColorBlackWhite As Boolean
        Get
            Return _PrintOptions.ColorBlackWhite
        End Get
        Set(value As Boolean)
            _PrintOptions.ColorBlackWhite = value
        End Set
    End Property

    ''' <summary>
    ''' Forwards to _PrintOptions. The graphic routines copy OptimizedForFax into each viewport
    ''' before printing.
    ''' </summary>
    Public Overrides Property OptimizedForFax As Boolean
        Get
            Return _PrintOptions.OptimizedForFax
        End Get
        Set(value As Boolean)
            _PrintOptions.OptimizedForFax = value
        End Set
    End Property

    ''' <summary>
    ''' MyBase.New must run first because _PageFrame, which the case printer receives below, belongs
    ''' to the base class. The services are looked up next, and only then is the case printer given
    ''' the frame and tab stop.
    ''' </summary>
    Public Sub New(ByVal printer As SellaVia.Print_PHYSICAL, ByVal pageFrame As SellaVia.PageFrame, ByVal serviceContainer As IServiceProvider, ByVal printOptions As ResultPrintOption)
        MyBase.New(printer, pageFrame, serviceContainer)
        _PrintOptions = printOptions
        ' CType on the service result means a measurement service that does not implement
        ' IHitMeasurementService raises InvalidCastException here, when the page is created,
        ' rather than while drawing.
        locAppMeasureUnit = CType(serviceContainer.GetService(Of IMeasureUnitService)(), Project.IHitMeasurementService)

        Dim factory As ISpecificPrintingFactory = New SpecificPrintingFactory()
        _Calculation = serviceContainer.GetService(Of Contract.ICalculation)()
        ' The factory picks the case printer from the same options object that this page reads,
        ' together with the service container.
        _SpecificPrinting = factory.GetSpecificPrinting(_PrintOptions, serviceContainer)

        ' Sharing the frame means rows written by the case printer and by this class advance one
        ' cursor, so their output interleaves in call order.
        _SpecificPrinting.PageFrame = _PageFrame
        _SpecificPrinting.TabStop = _TabStop
        TVName = serviceContainer.GetService(Of Contract.ITVName)()
    End Sub

    ''' <summary>
    ''' Entry point for each page. The sections run in a fixed order: logo, input, an optional
    ''' failure notice, element results, then graphics. The input and results sections check their
    ''' own option flags, so turning one off leaves the rest in place and shifts what follows up the
    ''' page.
    ''' </summary>
    Public Overrides Sub ToDraw(ByVal g As Graphics, ByVal Page As Integer)
        ' Must come first: DrawInput, DrawCalculationResults and DrawGraphics all read _Pos.
        _Pos = _SpecificPrinting.Position

        DrawLogo(g, Page)
        DrawInput(g, Page)
        ' When the calculation found no solution, a bold notice and the static forces per laying
        ' section are printed between blank rows. The element results and graphics still follow.
        If _Calculation.Status.OK = False Then
            _PageFrame.OutTextRow(False)
            _PageFrame.OutTextRowf(g, String.Format("</BOLD/{0}/>", My.Resources.PagePrintingResultsRes.NoPossibleSolution))
            _PageFrame.OutTextRow(False)
            ' The printer writes into the same frame. Its value column is set to _Tabstop2 before
            ' Print so it lines up with the element list printed later.
            Dim layingSectionStaticForcePrinter As New LayingSectionStaticForcePrinter(ServiceContainer, _PageFrame)
            layingSectionStaticForcePrinter.ValueTabStop = _Tabstop2
            layingSectionStaticForcePrinter.Print(g, Page)
            _PageFrame.OutTextRow(False)
        End If
        DrawCalculationResults(g, Page)
        DrawGraphics(g, Page)
    End Sub

    ''' <summary>
    ''' Places the logo in the top-right corner of the client area using absolute coordinates. It
    ''' does not move the row cursor, so the text below starts where it would without the logo.
    ''' </summary>
    Private Sub DrawLogo(ByVal g As Graphics, ByVal Page As Integer)

        With _SpecificPrinting.PageFrame

            Dim y As Single = .Current.Y
            Dim lastY As Single = .HeightRow

            Dim ImageHeight As Single = 15
            ' The box is 15 units wide and 15 × (logo height / logo width) high. For example, a
            ' 200 × 100 pixel logo gives 15 × 100 / 200 = 7.5, a 15 × 7.5 box that keeps the 2:1
            ' shape.
            Dim ImageWidth As Single = ImageHeight * My.Resources.Resources.Dalnono_Logo.Height / My.Resources.Resources.Dalnono_Logo.Width
            Dim space As Single = 5

            ' The left edge is the client right edge minus the 15-unit box and 5 units of spacing.
            ' The top is the client top.
            Dim bound As New RectangleF(.ClientBound.Left + .ClientBound.Width - ImageHeight - space, .ClientBound.Top, ImageHeight, ImageWidth)

            .DrawImage(g, My.Resources.Resources.Dalnono_Logo, bound, False)

        End With
    End Sub

    ''' <summary>
    ''' Prints the case 2 geometry: slab B and L, support depth ty, the x system length (equal to B)
    ''' and the y system length built as L + allowance + ty. slf formats only the converted
    ''' allowance; the other values use the service's per-variable formatting.
    ''' </summary>
    Private Sub DrawInputGeoCase2(ByVal g As Graphics, ByVal slf As String, ByVal TabStop As Integer)
        With _PageFrame
            ' The geometry component is read in the slab linear unit each time a value is printed,
            ' so all values in this block share that unit.
            Dim geo As Project.Case2SlabGeometrie = _Pos.Geometry.GetComponent(Of Project.Case2SlabGeometrie)()
            .OutTextRowf(g, My.Resources.PagePrintingResultsRes.SlabDimension, False)
            ' The format reuses {3}, so B and L both carry the slab unit symbol.
            .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2} {3}; {4} = {5} {3}", TabStop, "B", locAppMeasureUnit.ValueToStringWithFormat(geo.B(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.B), locAppMeasureUnit.SlabLinearUnit.Symbol, "L", locAppMeasureUnit.ValueToStringWithFormat(geo.L(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.L)))

            .OutTextRowf(g, My.Resources.PagePrintingResultsRes.CalculatedPointOfSupport, False)
            .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2} {3}", TabStop, "t</bot/y/>", locAppMeasureUnit.ValueToStringWithFormat(geo.ty(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.ty), locAppMeasureUnit.SlabLinearUnit.Symbol))

            .OutTextRowf(g, My.Resources.PagePrintingResultsRes.SystemDimensions, False)
            ' The x system length is B itself, with no allowance added in case 2.
            .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2} {3}", TabStop, "l</bot/x/>", locAppMeasureUnit.ValueToStringWithFormat(geo.B(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.B), locAppMeasureUnit.SlabLinearUnit.Symbol))
            ' The allowance is 12 cm only when the design code contains HIT2 and the insulating
            ' width is SP. Every other combination uses 8 cm. The allowance is converted from
            ' centimetres into the slab unit before it is added.
            If _Pos.GeneralStatements.DesignCode.Contains("HIT2") And _Pos.GeneralStatements.InsulatingWidth = Contract.EInsulatingWidth.SP Then

                ' In Case 2 is the length only depends on his insultating Width
                Dim LYAdd As Double = geo.L(locAppMeasureUnit.SlabLinearUnit) + Meas.Linear.Convert(12, Meas.Linear.cm, locAppMeasureUnit.SlabLinearUnit) + geo.ty(locAppMeasureUnit.SlabLinearUnit)
                ' Example in metres: L = 1.50, ty = 0.20 and 12 cm converted to 0.12 give 1.50 +
                ' 0.12 + 0.20 = 1.82. The row shows the three addends in that order, then the sum
                ' and the unit symbol.
                .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2}+{3}+{4} = {5} {6}", TabStop, "l</bot/y/>", locAppMeasureUnit.ValueToStringWithFormat(geo.L(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.L), Meas.Linear.Convert(12, Meas.Linear.cm, locAppMeasureUnit.SlabLinearUnit).ToString(slf), locAppMeasureUnit.ValueToStringWithFormat(geo.ty(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.ty), locAppMeasureUnit.ValueToStringWithFormat(LYAdd, Contract.EVarNameID.L), locAppMeasureUnit.SlabLinearUnit.Symbol))

            Else

                ' In Case 2 is the length only depends on his insultating Width
                Dim LYAdd As Double = geo.L(locAppMeasureUnit.SlabLinearUnit) + Meas.Linear.Convert(8, Meas.Linear.cm, locAppMeasureUnit.SlabLinearUnit) + geo.ty(locAppMeasureUnit.SlabLinearUnit)

                ' Same layout with the 8 cm allowance: L = 1.50 and ty = 0.20 give 1.50 + 0.08 +
                ' 0.20 = 1.78 m.
                .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2}+{3}+{4} = {5} {6}", TabStop, "l</bot/y/>", locAppMeasureUnit.ValueToStringWithFormat(geo.L(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.L), Meas.Linear.Convert(8, Meas.Linear.cm, locAppMeasureUnit.SlabLinearUnit).ToString(slf), locAppMeasureUnit.ValueToStringWithFormat(geo.ty(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.ty), locAppMeasureUnit.ValueToStringWithFormat(LYAdd, Contract.EVarNameID.L), locAppMeasureUnit.SlabLinearUnit.Symbol))

            End If
        End With
    End Sub

    ''' <summary>
    ''' Case 3 reads the bearing to choose the system-length rule for each direction. A hinged y
    ''' support makes l_x add tx plus an allowance on both sides of B. A hinged x support makes l_y
    ''' add ty plus an allowance to L. Insulating width HP selects the smaller allowances (8 cm, or
    ''' 4 cm without hinge); any other width selects 12 cm or 6 cm.
    ''' </summary>
    Private Sub DrawInputGeoCase3(ByVal g As Graphics, ByVal slf As String, ByVal TabStop As Integer)
        With _PageFrame
            Dim geo As Project.Case3SlabGeometrie = _Pos.Geometry.GetComponent(Of Project.Case3SlabGeometrie)()
            .OutTextRowf(g, My.Resources.PagePrintingResultsRes.SlabDimension, False)
            .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2} {3}; {4} = {5} {3}", TabStop, "B", locAppMeasureUnit.ValueToStringWithFormat(geo.B(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.B), locAppMeasureUnit.SlabLinearUnit.Symbol, "L", locAppMeasureUnit.ValueToStringWithFormat(geo.L(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.L)))

            ' The bearing component must match the case 3 type for the piece and part fields below
            ' to be available.
            Dim bearing As Project.HitBearingCase3 = _Pos.Bearing.GetComponent(Of Project.HitBearingCase3)()
            Dim oneXBearing As Boolean = False
            Dim oneYBearing As Boolean = False
            ' For a one-piece bearing only the x flag can become True, by a hinged support. In
            ' case 3 the y flag stays False in this branch.
            If bearing.Piece = Project.BearingPieceType.OnePiece Then
                If bearing.OnePieceSupport = Project.SupportType.Hinged Then
                    oneXBearing = True
                Else
                    oneXBearing = False
                End If
                oneYBearing = False
            Else
                ' For a multi-piece bearing a flag turns True as soon as one part in that
                ' direction is hinged. Empty part lists leave both flags False.
                oneXBearing = False
                oneYBearing = False
                For i As Integer = 0 To bearing.XBearingParts.Count - 1
                    If bearing.XBearingParts(i).Support = Project.SupportType.Hinged Then
                        oneXBearing = True
                        Exit For
                    End If
                Next
                For i As Integer = 0 To bearing.YBearingParts.Count - 1
                    If bearing.YBearingParts(i).Support = Project.SupportType.Hinged Then
                        oneYBearing = True
                        Exit For
                    End If
                Next
            End If

            .OutTextRowf(g, My.Resources.PagePrintingResultsRes.CalculatedPointOfSupport, False)

            .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2} {3}; {4} = {5} {3}", TabStop, "t</bot/x/>", locAppMeasureUnit.ValueToStringWithFormat(geo.tx(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.tx), locAppMeasureUnit.SlabLinearUnit.Symbol, "t</bot/y/>", locAppMeasureUnit.ValueToStringWithFormat(geo.ty(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.ty)))

            .OutTextRowf(g, My.Resources.PagePrintingResultsRes.SystemDimensions, False)
            ' With a hinged y part, l_x = B + 2 × (tx + allowance). Example in metres with HP: B =
            ' 3.00, tx = 0.20 and allowance 0.08 give 3.00 + 2 × 0.28 = 3.56. The row prints
            ' tx+a+B+a+tx by reusing placeholders {2} and {3}.
            If oneYBearing = True Then
                Dim addLineWidth As Double = CDbl(IIf(_Pos.GeneralStatements.InsulatingWidth = Contract.EInsulatingWidth.HP, 8, 12))
                Dim LXAdd As Double = geo.B(locAppMeasureUnit.SlabLinearUnit) + 2 * (geo.tx(locAppMeasureUnit.SlabLinearUnit) + Meas.Linear.Convert(addLineWidth, Meas.Linear.cm, locAppMeasureUnit.SlabLinearUnit))
                .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2}+{3}+{4}+{3}+{2} = {5} {6}", TabStop, "l</bot/x/>", locAppMeasureUnit.ValueToStringWithFormat(geo.tx(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.tx), Meas.Linear.Convert(addLineWidth, Meas.Linear.cm, locAppMeasureUnit.SlabLinearUnit).ToString(slf), locAppMeasureUnit.ValueToStringWithFormat(geo.B(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.B), locAppMeasureUnit.ValueToStringWithFormat(LXAdd, Contract.EVarNameID.B), locAppMeasureUnit.SlabLinearUnit.Symbol))
            Else
                ' Without a hinged y part, l_x = B plus a single allowance of 4 cm (HP) or 6 cm.
                ' For example, B = 3.00 m with 6 cm gives 3.06 m.
                Dim addLineWidth As Double = CDbl(IIf(_Pos.GeneralStatements.InsulatingWidth = Contract.EInsulatingWidth.HP, 4, 6))
                Dim LXAdd As Double = geo.B(locAppMeasureUnit.SlabLinearUnit) + Meas.Linear.Convert(addLineWidth, Meas.Linear.cm, locAppMeasureUnit.SlabLinearUnit)
                .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2}+{3}+{2} = {4} {5}", TabStop, "l</bot/x/>", Meas.Linear.Convert(addLineWidth, Meas.Linear.cm, locAppMeasureUnit.SlabLinearUnit).ToString(slf), locAppMeasureUnit.ValueToStringWithFormat(geo.B(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.B), locAppMeasureUnit.ValueToStringWithFormat(LXAdd, Contract.EVarNameID.B), locAppMeasureUnit.SlabLinearUnit.Symbol))
            End If

            ' With a hinged x part, l_y = L + ty + allowance of 8 or 12 cm, printed in the order
            ' ty, allowance, L. For example, L = 1.50, ty = 0.20 and HP give 1.50 + 0.20 + 0.08 =
            ' 1.78 m.
            If oneXBearing = True Then
                Dim addLineWidthLow As Double = CDbl(IIf(_Pos.GeneralStatements.InsulatingWidth = Contract.EInsulatingWidth.HP, 8, 12))
                Dim LYAdd As Double = geo.L(locAppMeasureUnit.SlabLinearUnit) + geo.ty(locAppMeasureUnit.SlabLinearUnit) + Meas.Linear.Convert(addLineWidthLow, Meas.Linear.cm, locAppMeasureUnit.SlabLinearUnit)
                .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2}+{3}+{4}  = {5} {6}", TabStop, "l</bot/y/>", locAppMeasureUnit.ValueToStringWithFormat(geo.ty(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.ty), Meas.Linear.Convert(addLineWidthLow, Meas.Linear.cm, locAppMeasureUnit.SlabLinearUnit).ToString(slf), locAppMeasureUnit.ValueToStringWithFormat(geo.L(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.L), locAppMeasureUnit.ValueToStringWithFormat(LYAdd, Contract.EVarNameID.L), locAppMeasureUnit.SlabLinearUnit.Symbol))
            Else
                ' Without a hinged x part, l_y = L plus 4 cm (HP) or 6 cm. For example, L = 1.50 m
                ' and 6 cm give 1.56 m.
                Dim addLineWidthLow As Double = CDbl(IIf(_Pos.GeneralStatements.InsulatingWidth = Contract.EInsulatingWidth.HP, 4, 6))
                Dim LYAdd As Double = geo.L(locAppMeasureUnit.SlabLinearUnit) + Meas.Linear.Convert(addLineWidthLow, Meas.Linear.cm, locAppMeasureUnit.SlabLinearUnit)
                .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2}+{3} = {4} {5}", TabStop, "l</bot/y/>", Meas.Linear.Convert(addLineWidthLow, Meas.Linear.cm, locAppMeasureUnit.SlabLinearUnit).ToString(slf), locAppMeasureUnit.ValueToStringWithFormat(geo.L(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.L), locAppMeasureUnit.ValueToStringWithFormat(LYAdd, Contract.EVarNameID.L), locAppMeasureUnit.SlabLinearUnit.Symbol))
            End If
        End With
    End Sub

    ''' <summary>
    ''' Case 4 follows case 3 with two differences. A hinged one-piece bearing sets both flags. With
    ''' a hinged y support, l_x adds tx and the allowance once: B + tx + allowance.
    ''' </summary>
    Private Sub DrawInputGeoCase4(ByVal g As Graphics, ByVal slf As String, ByVal TabStop As Integer)
        With _PageFrame
            Dim geo As Project.Case4SlabGeometrie = _Pos.Geometry.GetComponent(Of Project.Case4SlabGeometrie)()
            .OutTextRowf(g, My.Resources.PagePrintingResultsRes.SlabDimension, False)
            .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2} {3}; {4} = {5} {3}", TabStop, "B", locAppMeasureUnit.ValueToStringWithFormat(geo.B(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.B), locAppMeasureUnit.SlabLinearUnit.Symbol, "L", locAppMeasureUnit.ValueToStringWithFormat(geo.L(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.L)))

            ' The bearing must be the case 4 type so that the piece, support and part lists below
            ' exist.
            Dim bearing As Project.HitBearingCase4 = _Pos.Bearing.GetComponent(Of Project.HitBearingCase4)()
            Dim oneXBearing As Boolean = False
            Dim oneYBearing As Boolean = False
            ' A hinged one-piece bearing sets both directions. Any other one-piece support leaves
            ' both flags False.
            If bearing.Piece = Project.BearingPieceType.OnePiece Then
                If bearing.OnePieceSupport = Project.SupportType.Hinged Then
                    oneXBearing = True
                    oneYBearing = True
                End If
            Else
                ' As in case 3, one hinged part per direction is enough and the loop stops at the
                ' first one.
                For i As Integer = 0 To bearing.XBearingParts.Count - 1
                    If bearing.XBearingParts(i).Support = Project.SupportType.Hinged Then
                        oneXBearing = True
                        Exit For
                    End If
                Next
                For i As Integer = 0 To bearing.YBearingParts.Count - 1
                    If bearing.YBearingParts(i).Support = Project.SupportType.Hinged Then
                        oneYBearing = True
                        Exit For
                    End If
                Next
            End If

            .OutTextRowf(g, My.Resources.PagePrintingResultsRes.CalculatedPointOfSupport, False)

            .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2} {3}; {4} = {5} {3}", TabStop, "t</bot/x/>", locAppMeasureUnit.ValueToStringWithFormat(geo.tx(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.tx), locAppMeasureUnit.SlabLinearUnit.Symbol, "t</bot/y/>", locAppMeasureUnit.ValueToStringWithFormat(geo.ty(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.ty)))

            .OutTextRowf(g, My.Resources.PagePrintingResultsRes.SystemDimensions, False)
            ' Example in metres: B = 3.00, tx = 0.20 and a non-HP width (12 cm) give 3.00 + 0.20 +
            ' 0.12 = 3.32. The row prints tx, allowance, B, then the sum.
            If oneYBearing = True Then
                Dim addLineWidth As Double = CDbl(IIf(_Pos.GeneralStatements.InsulatingWidth = Contract.EInsulatingWidth.HP, 8, 12))
                Dim LXAdd As Double = geo.B(locAppMeasureUnit.SlabLinearUnit) + geo.tx(locAppMeasureUnit.SlabLinearUnit) + Meas.Linear.Convert(addLineWidth, Meas.Linear.cm, locAppMeasureUnit.SlabLinearUnit)
                .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2}+{3}+{4} = {5} {6}", TabStop, "l</bot/x/>", locAppMeasureUnit.ValueToStringWithFormat(geo.tx(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.tx), Meas.Linear.Convert(addLineWidth, Meas.Linear.cm, locAppMeasureUnit.SlabLinearUnit).ToString(slf), locAppMeasureUnit.ValueToStringWithFormat(geo.B(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.B), locAppMeasureUnit.ValueToStringWithFormat(LXAdd, Contract.EVarNameID.B), locAppMeasureUnit.SlabLinearUnit.Symbol))
            Else
                Dim addLineWidth As Double = CDbl(IIf(_Pos.GeneralStatements.InsulatingWidth = Contract.EInsulatingWidth.HP, 4, 6))
                Dim LXAdd As Double = geo.B(locAppMeasureUnit.SlabLinearUnit) + Meas.Linear.Convert(addLineWidth, Meas.Linear.cm, locAppMeasureUnit.SlabLinearUnit)
                .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2}+{3} = {4} {5}", TabStop, "l</bot/x/>", Meas.Linear.Convert(addLineWidth, Meas.Linear.cm, locAppMeasureUnit.SlabLinearUnit).ToString(slf), locAppMeasureUnit.ValueToStringWithFormat(geo.B(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.B), locAppMeasureUnit.ValueToStringWithFormat(LXAdd, Contract.EVarNameID.B), locAppMeasureUnit.SlabLinearUnit.Symbol))
            End If

            ' Same l_y rule as case 3: L + ty + 8/12 cm with a hinged x part, otherwise L + 4/6
            ' cm.
            If oneXBearing = True Then
                Dim addLineWidthLow As Double = CDbl(IIf(_Pos.GeneralStatements.InsulatingWidth = Contract.EInsulatingWidth.HP, 8, 12))
                Dim LYAdd As Double = geo.L(locAppMeasureUnit.SlabLinearUnit) + geo.ty(locAppMeasureUnit.SlabLinearUnit) + Meas.Linear.Convert(addLineWidthLow, Meas.Linear.cm, locAppMeasureUnit.SlabLinearUnit)
                .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2}+{3}+{4}  = {5} {6}", TabStop, "l</bot/y/>", locAppMeasureUnit.ValueToStringWithFormat(geo.ty(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.ty), Meas.Linear.Convert(addLineWidthLow, Meas.Linear.cm, locAppMeasureUnit.SlabLinearUnit).ToString(slf), locAppMeasureUnit.ValueToStringWithFormat(geo.L(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.L), locAppMeasureUnit.ValueToStringWithFormat(LYAdd, Contract.EVarNameID.L), locAppMeasureUnit.SlabLinearUnit.Symbol))
            Else
                Dim addLineWidthLow As Double = CDbl(IIf(_Pos.GeneralStatements.InsulatingWidth = Contract.EInsulatingWidth.HP, 4, 6))
                Dim LYAdd As Double = geo.L(locAppMeasureUnit.SlabLinearUnit) + Meas.Linear.Convert(addLineWidthLow, Meas.Linear.cm, locAppMeasureUnit.SlabLinearUnit)
                .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2}+{3} = {4} {5}", TabStop, "l</bot/y/>", Meas.Linear.Convert(addLineWidthLow, Meas.Linear.cm, locAppMeasureUnit.SlabLinearUnit).ToString(slf), locAppMeasureUnit.ValueToStringWithFormat(geo.L(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.L), locAppMeasureUnit.ValueToStringWithFormat(LYAdd, Contract.EVarNameID.L), locAppMeasureUnit.SlabLinearUnit.Symbol))
            End If
        End With
    End Sub

    ''' <summary>
    ''' Case 5 extends the case 4 block with the cantilever lengths Lkx and Lky. It prints tx and ty
    ''' before examining the bearing, and uses the same hinged/non-hinged length rules for x and y.
    ''' </summary>
    Private Sub DrawInputGeoCase5(ByVal g As Graphics, ByVal slf As String, ByVal TabStop As Integer)
        With _PageFrame

            Dim geo As Project.Case5SlabGeometrie = _Pos.Geometry.GetComponent(Of Project.Case5SlabGeometrie)()
            .OutTextRowf(g, My.Resources.PagePrintingResultsRes.SlabDimension, False)
            .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2} {3}; {4} = {5} {3}", TabStop, "B", locAppMeasureUnit.ValueToStringWithFormat(geo.B(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.B), locAppMeasureUnit.SlabLinearUnit.Symbol, "L", locAppMeasureUnit.ValueToStringWithFormat(geo.L(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.L)))

            ' Lkx and Lky share one row and the slab unit symbol through the reused {3}.
            .OutTextRowf(g, My.Resources.PagePrintingResultsRes.SlabCantilever, False)
            .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2} {3}; {4} = {5} {3}", TabStop, "L</bot/k,x/>", locAppMeasureUnit.ValueToStringWithFormat(geo.Lkx(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.Lkx), locAppMeasureUnit.SlabLinearUnit.Symbol, "L</bot/k,y/>", locAppMeasureUnit.ValueToStringWithFormat(geo.Lky(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.Lky)))

            .OutTextRowf(g, My.Resources.PagePrintingResultsRes.CalculatedPointOfSupport, False)

            .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2} {3}; {4} = {5} {3}", TabStop, "t</bot/x/>", locAppMeasureUnit.ValueToStringWithFormat(geo.tx(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.tx), locAppMeasureUnit.SlabLinearUnit.Symbol, "t</bot/y/>", locAppMeasureUnit.ValueToStringWithFormat(geo.ty(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.ty)))

            ' The bearing flags are evaluated here, after the support depths have been printed, so
            ' the order of output differs from cases 3 and 4.
            Dim bearing As Project.HitBearingCase5 = _Pos.Bearing.GetComponent(Of Project.HitBearingCase5)()
            Dim oneXBearing As Boolean = False
            Dim oneYBearing As Boolean = False
            If bearing.Piece = Project.BearingPieceType.OnePiece Then
                If bearing.OnePieceSupport = Project.SupportType.Hinged Then
                    oneXBearing = True
                    oneYBearing = True
                End If
            Else
                For i As Integer = 0 To bearing.XBearingParts.Count - 1
                    If bearing.XBearingParts(i).Support = Project.SupportType.Hinged Then
                        oneXBearing = True
                        Exit For
                    End If
                Next
                For i As Integer = 0 To bearing.YBearingParts.Count - 1
                    If bearing.YBearingParts(i).Support = Project.SupportType.Hinged Then
                        oneYBearing = True
                        Exit For
                    End If
                Next
            End If

            ' Same rules as case 4: with a hinged y part l_x = B + tx + 8/12 cm, otherwise B + 4/6
            ' cm; likewise for l_y with the x flag.
            .OutTextRowf(g, My.Resources.PagePrintingResultsRes.SystemDimensions, False)
            If oneYBearing = True Then
                Dim addLineWidth As Double = CDbl(IIf(_Pos.GeneralStatements.InsulatingWidth = Contract.EInsulatingWidth.HP, 8, 12))
                Dim LXAdd As Double = geo.B(locAppMeasureUnit.SlabLinearUnit) + geo.tx(locAppMeasureUnit.SlabLinearUnit) + Meas.Linear.Convert(addLineWidth, Meas.Linear.cm, locAppMeasureUnit.SlabLinearUnit)
                .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2}+{3}+{4} = {5} {6}", TabStop, "l</bot/x/>", locAppMeasureUnit.ValueToStringWithFormat(geo.tx(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.tx), Meas.Linear.Convert(addLineWidth, Meas.Linear.cm, locAppMeasureUnit.SlabLinearUnit).ToString(slf), locAppMeasureUnit.ValueToStringWithFormat(geo.B(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.B), locAppMeasureUnit.ValueToStringWithFormat(LXAdd, Contract.EVarNameID.B), locAppMeasureUnit.SlabLinearUnit.Symbol))
            Else
                Dim addLineWidth As Double = CDbl(IIf(_Pos.GeneralStatements.InsulatingWidth = Contract.EInsulatingWidth.HP, 4, 6))
                Dim LXAdd As Double = geo.B(locAppMeasureUnit.SlabLinearUnit) + Meas.Linear.Convert(addLineWidth, Meas.Linear.cm, locAppMeasureUnit.SlabLinearUnit)
                .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2}+{3} = {4} {5}", TabStop, "l</bot/x/>", Meas.Linear.Convert(addLineWidth, Meas.Linear.cm, locAppMeasureUnit.SlabLinearUnit).ToString(slf), locAppMeasureUnit.ValueToStringWithFormat(geo.B(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.B), locAppMeasureUnit.ValueToStringWithFormat(LXAdd, Contract.EVarNameID.B), locAppMeasureUnit.SlabLinearUnit.Symbol))
            End If

            If oneXBearing = True Then
                Dim addLineWidthLow As Double = CDbl(IIf(_Pos.GeneralStatements.InsulatingWidth = Contract.EInsulatingWidth.HP, 8, 12))
                Dim LYAdd As Double = geo.L(locAppMeasureUnit.SlabLinearUnit) + geo.ty(locAppMeasureUnit.SlabLinearUnit) + Meas.Linear.Convert(addLineWidthLow, Meas.Linear.cm, locAppMeasureUnit.SlabLinearUnit)
                .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2}+{3}+{4}  = {5} {6}", TabStop, "l</bot/y/>", locAppMeasureUnit.ValueToStringWithFormat(geo.ty(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.ty), Meas.Linear.Convert(addLineWidthLow, Meas.Linear.cm, locAppMeasureUnit.SlabLinearUnit).ToString(slf), locAppMeasureUnit.ValueToStringWithFormat(geo.L(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.L), locAppMeasureUnit.ValueToStringWithFormat(LYAdd, Contract.EVarNameID.L), locAppMeasureUnit.SlabLinearUnit.Symbol))
            Else
                Dim addLineWidthLow As Double = CDbl(IIf(_Pos.GeneralStatements.InsulatingWidth = Contract.EInsulatingWidth.HP, 4, 6))
                Dim LYAdd As Double = geo.L(locAppMeasureUnit.SlabLinearUnit) + Meas.Linear.Convert(addLineWidthLow, Meas.Linear.cm, locAppMeasureUnit.SlabLinearUnit)
                .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2}+{3} = {4} {5}", TabStop, "l</bot/y/>", Meas.Linear.Convert(addLineWidthLow, Meas.Linear.cm, locAppMeasureUnit.SlabLinearUnit).ToString(slf), locAppMeasureUnit.ValueToStringWithFormat(geo.L(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.L), locAppMeasureUnit.ValueToStringWithFormat(LYAdd, Contract.EVarNameID.L), locAppMeasureUnit.SlabLinearUnit.Symbol))
            End If
        End With
    End Sub

    ''' <summary>
    ''' Case 6 has only an x flag. The x system length is printed as B with no allowance. The y
    ''' length follows the hinged/non-hinged rule of the other cases. A span length LSt closes the
    ''' block.
    ''' </summary>
    Private Sub DrawInputGeoCase6(ByVal g As Graphics, ByVal slf As String, ByVal TabStop As Integer)
        With _PageFrame
            Dim geo As Project.Case6SlabGeometrie = _Pos.Geometry.GetComponent(Of Project.Case6SlabGeometrie)()
            .OutTextRowf(g, My.Resources.PagePrintingResultsRes.SlabDimension, False)
            .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2} {3}; {4} = {5} {3}", TabStop, "B", locAppMeasureUnit.ValueToStringWithFormat(geo.B(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.B), locAppMeasureUnit.SlabLinearUnit.Symbol, "L", locAppMeasureUnit.ValueToStringWithFormat(geo.L(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.L)))

            ' The bearing must be the case 6 type. Only its x parts matter here.
            Dim bearing As Project.HitBearingCase6 = _Pos.Bearing.GetComponent(Of Project.HitBearingCase6)()
            Dim oneXBearing As Boolean = False
            ' A one-piece bearing sets the flag only when it is hinged. A multi-piece bearing sets
            ' it when any x part is hinged.
            If bearing.Piece = Project.BearingPieceType.OnePiece Then
                If bearing.OnePieceSupport = Project.SupportType.Hinged Then
                    oneXBearing = True
                Else
                    oneXBearing = False
                End If
            Else
                oneXBearing = False
                For i As Integer = 0 To bearing.XBearingParts.Count - 1
                    If bearing.XBearingParts(i).Support = Project.SupportType.Hinged Then
                        oneXBearing = True
                        Exit For
                    End If
                Next
            End If

            ' Only ty is printed as the calculated support depth in case 6; there is no tx.
            .OutTextRowf(g, My.Resources.PagePrintingResultsRes.CalculatedPointOfSupport, False)

            .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2} {3}", TabStop, "t</bot/y/>", locAppMeasureUnit.ValueToStringWithFormat(geo.ty(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.ty), locAppMeasureUnit.SlabLinearUnit.Symbol))

            .OutTextRowf(g, My.Resources.PagePrintingResultsRes.SystemDimensions, False)
            ' l_x is B with no allowance, whatever the bearing.
            .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2} {3}", TabStop, "l</bot/x/>", locAppMeasureUnit.ValueToStringWithFormat(geo.B(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.B), locAppMeasureUnit.SlabLinearUnit.Symbol))

            ' l_y = L + ty + 8 or 12 cm with a hinged x part, otherwise L + 4 or 6 cm. For
            ' example, L = 2.00 m, ty = 0.25 m and 12 cm give 2.37 m.
            If oneXBearing = True Then
                Dim addLineWidthLow As Double = CDbl(IIf(_Pos.GeneralStatements.InsulatingWidth = Contract.EInsulatingWidth.HP, 8, 12))
                Dim LYAdd As Double = geo.L(locAppMeasureUnit.SlabLinearUnit) + geo.ty(locAppMeasureUnit.SlabLinearUnit) + Meas.Linear.Convert(addLineWidthLow, Meas.Linear.cm, locAppMeasureUnit.SlabLinearUnit)
                .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2}+{3}+{4}  = {5} {6}", TabStop, "l</bot/y/>", locAppMeasureUnit.ValueToStringWithFormat(geo.ty(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.ty), Meas.Linear.Convert(addLineWidthLow, Meas.Linear.cm, locAppMeasureUnit.SlabLinearUnit).ToString(slf), locAppMeasureUnit.ValueToStringWithFormat(geo.L(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.L), locAppMeasureUnit.ValueToStringWithFormat(LYAdd, Contract.EVarNameID.B), locAppMeasureUnit.SlabLinearUnit.Symbol))
            Else
                Dim addLineWidthLow As Double = CDbl(IIf(_Pos.GeneralStatements.InsulatingWidth = Contract.EInsulatingWidth.HP, 4, 6))
                Dim LYAdd As Double = geo.L(locAppMeasureUnit.SlabLinearUnit) + Meas.Linear.Convert(addLineWidthLow, Meas.Linear.cm, locAppMeasureUnit.SlabLinearUnit)
                .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2}+{3} = {4} {5}", TabStop, "l</bot/y/>", Meas.Linear.Convert(addLineWidthLow, Meas.Linear.cm, locAppMeasureUnit.SlabLinearUnit).ToString(slf), locAppMeasureUnit.ValueToStringWithFormat(geo.L(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.L), locAppMeasureUnit.ValueToStringWithFormat(LYAdd, Contract.EVarNameID.L), locAppMeasureUnit.SlabLinearUnit.Symbol))
            End If
            ' The span length LSt is printed last, in the slab unit.
            .OutTextRowf(g, My.Resources.PagePrintingResultsRes.SpanLength, False)
            .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2} {3}", TabStop, "l</bot/St/>", locAppMeasureUnit.ValueToStringWithFormat(geo.LSt(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.LSt), locAppMeasureUnit.SlabLinearUnit.Symbol))
        End With
    End Sub

    ''' <summary>
    ''' Prints the input section when the Input option is set. It covers the approval and version
    ''' header, quality marks, validity notes, checksum warning, comment, case title and sketch,
    ''' geometry, validation hints, spring constants, materials and loads. Each block writes through
    ''' _PageFrame in turn, so moving a block moves everything printed after it.
    ''' </summary>
    Private Sub DrawInput(ByVal g As Graphics, ByVal Page As Integer)

        If _PrintOptions.Input = True Then
            With _PageFrame
                Dim left As Single
                Dim top As Single

                Dim DesignApproval As String

                ' The design code service's Code must be a Project.DesignCode. Its Approval text
                ' follows the element title on the first row.
                DesignApproval = CType(ServiceContainer.GetService(Of IDesignCodeService)().Code, Project.DesignCode).Approval

                ' The checksum provider is obtained here but awaited only after the header rows
                ' are written.
                Dim till As Contract.ICheckSumProvider = ServiceContainer.GetService(Of Contract.IHitDataBase)().CheckSumProvider

                ' Title variants: US HIT2 switches to another resource text. PL HIT2 removes one
                ' approval reference from the title and appends a combined reference at the end.
                Dim StrIso As String = My.Resources.PagePrintingResultsRes.DalnonoIsoElemenTTypHIT
                If _Pos.GeneralStatements.DesignCode = "US HIT2" Then
                    StrIso = My.Resources.PagePrintingResultsRes.DalnonoIsoElemenTTypHITICC
                End If
                If _Pos.GeneralStatements.DesignCode = "PL HIT2" Then
                    StrIso = StrIso.Replace("AT-15-8796/2015 &", "")
                    StrIso = StrIso & " AT-15-8796/2015 & ETA-18/0189"
                End If
                .OutTextRow(g, String.Format("{0} {1}", StrIso, DesignApproval))
                ' Druckt nun die Versionsnummer der Anwendung
                Dim Version As String = CType(Assembly.GetEntryAssembly.GetCustomAttributes(GetType(AssemblyDescriptionAttribute), False)(0), AssemblyDescriptionAttribute).Description
                ' The version shown here is the Description of the entry assembly's first
                ' AssemblyDescriptionAttribute, read just above. Because element (0) is indexed,
                ' the entry assembly must carry that attribute.
                .OutTextRow(g, String.Format(My.Resources.PagePrintingResultsRes.ProgramVersion, Version))
                .OutTextRow(False)

                ' Quality marks come from the case printer and sit directly below the header and a
                ' blank row.
                _SpecificPrinting.PrintQualityMarks(g, Page)

                .OutTextMultiRowf(g, My.Resources.PagePrintingResultsRes.TheDesignIncludingTheStaticValuesDoesOnlyApply, "</BOLD/{0}/>")

                ' The row before the first message is saved. printValidationMessage writes only
                ' when 20350 or 20351 exists, so an unchanged row means nothing was printed and
                ' the pair 20352/20353 is tried instead. At most one of the two pairs appears.
                Dim i As Integer = _PageFrame.Row

                printValidationMessage(g, "20350", "20351")

                If i = _PageFrame.Row Then
                    printValidationMessage(g, "20352", "20353")
                End If

                .OutTextRow(False)

                ' Await runs before CheckSums and CheckSum are read, so the comparison uses values
                ' only after it has returned.
                till.Await()

                ' The stored checksum for the position's design code is compared with the current
                ' one by ordinal String.Equals. Any difference adds a bold warning followed by a
                ' blank row.
                If String.Equals(till.CheckSums(_Pos.GeneralStatements.DesignCode), till.CheckSum) = False Then
                    .OutTextRowf(g, String.Format("</Bold/{0}/>", My.Resources.PagePrintingResultsRes.CheckSumWarning))
                    .OutTextRow(False)
                End If

                ' The comment appears only when it is non-empty, followed by a blank row.
                If String.IsNullOrEmpty(_Pos.Comment) = False Then
                    .OutTextRow(g, String.Format(My.Resources.PagePrintingResultsRes.Comment, _Pos.Comment))
                    .OutTextRow(False)
                End If

                ' Both helpers map the geometry case key. For Case1_x the description is empty,
                ' and only the underlined title is printed.
                Dim CaseText As String = GetCaseString(_Pos.Geometry.GeometryCase)
                Dim CaseDescription As String = GetCaseDescription(_Pos.Geometry.GeometryCase)
                Dim heigth As Single
                Select Case _Pos.Geometry.GeometryCase
                    Case "Case2", "Case3", "Case4", "Case5", "Case6"
                        ' For cases 2–6 the description is a format whose {0} receives the slab
                        ' unit symbol. A 50-unit-high band is reserved below the title for a
                        ' geometry sketch.
                        .OutTextRowf(g, String.Format("</UNL/{0} {1}/> - {2}", My.Resources.PagePrintingResultsRes.CaseText, CaseText, String.Format(CaseDescription, locAppMeasureUnit.SlabLinearUnit.Symbol)))
                        heigth = 50
                        ' The sketch is drawn only when the current row lies on the page being
                        ' rendered. Otherwise only top is taken. In both branches SetRowAtCurrentY
                        ' moves the cursor past the 50-unit band, so later rows land in the same
                        ' place.
                        If .Page = .PageOfRow(.Row) Then
                            left = .ClientBound.Left
                            top = .Current.Y

                            Dim Gr As Graphic.GeoGraphic

                            Dim IOP As Contract.IOptionsPrinting = Project.StaticServiceLocator.GetService(Of Contract.IOptionsService)().OptionsPrinting

                            ' A fresh GeoGraphic is created for each print. Its viewport copies
                            ' the fax and colour options and the printing font from the options
                            ' service, gets a 1-unit margin, and is sized from 5 units in from the
                            ' left to the client width minus 5. It is then reset, printed and
                            ' disposed.
                            Gr = New Graphic.GeoGraphic(ServiceContainer.GetService(Of Graphic.GraphicService)().GetNewGraphicContainer())
                            Gr.Picture.Viewport.OptimizedForFax = _PrintOptions.OptimizedForFax
                            Gr.Picture.Viewport.SetMargin(1, 1)
                            Gr.Picture.Viewport.Font = New Font(IOP.FontFamily.Value, IOP.FontSize.Value)
                            Gr.Picture.BackColor = Color.White
                            Gr.InitPrinting("Geometry")

                            Gr.Picture.Viewport.Size(left + 5, top, .ClientBound.Width - 5, heigth, False)
                            Gr.Picture.Viewport.ColorBlackWhite = _PrintOptions.ColorBlackWhite

                            Gr.Picture.Reset()
                            Gr.Picture.Print(g)
                            Gr.Dispose()
                        Else
                            top = .Current.Y
                        End If
                        ' The row is set below the sketch band whether or not the sketch was
                        ' drawn, so page layout does not depend on which page is rendered.
                        .SetRowAtCurrentY(top + heigth)
                        .OutTextRow(False)
                    Case Else
                        .OutTextRowf(g, String.Format("</UNL/{0} {1}/>", My.Resources.PagePrintingResultsRes.CaseText, CaseText))
                End Select

                .OutTextRow(False)

                .OutTextRowf(g, String.Format("</UNL/{0}/>", My.Resources.PagePrintingResultsRes.SlabGeometrySystem))

                ' hHitGeometry holds the slab thickness h and the element height hHIT. h is
                ' printed in the main linear unit, hHIT in its own configured unit.
                Dim geo As Project.hHitGeometry = _Pos.Geometry.GetComponent(Of Project.hHitGeometry)()
                Dim lengthUnitString As String = locAppMeasureUnit.Format(locAppMeasureUnit.MainLinearUnit)
                ' The slab unit format string is passed to the case routines as slf, where it
                ' formats the converted allowances.
                Dim lengthAthSlab As String = locAppMeasureUnit.Format(locAppMeasureUnit.SlabLinearUnit)

                'Druck die Case _Pos abhängigen Werte

                If _Pos.Geometry.GeometryCase <> "Case1_3" Then ' Die dicke spielt dort keine Rolle
                    .OutTextRowf(g, My.Resources.PagePrintingResultsRes.SlabThickness, False)
                    .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2} {3}", _TabStop, "h", locAppMeasureUnit.ValueToStringWithFormat(geo.h(locAppMeasureUnit.MainLinearUnit), Contract.EVarNameID.h), locAppMeasureUnit.MainLinearUnit.Symbol))
                End If

                ' The element height is printed for every case, including Case1_3, where the
                ' thickness above was skipped.
                .OutTextRowf(g, My.Resources.PagePrintingResultsRes.ElementHeight, False)
                .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2} {3}", _TabStop, "h</bot/HIT/>", locAppMeasureUnit.ValueToStringWithFormat(geo.hHIT(locAppMeasureUnit.hHITLinearUnit), Contract.EVarNameID.hHIT), locAppMeasureUnit.hHITLinearUnit.Symbol))

                ' Case-specific geometry: Case1_2 prints its width B, Case1_3 prints nothing here,
                ' cases 2–6 call their DrawInputGeoCase routine with _TabStop, and other case keys
                ' add nothing.
                Select Case _Pos.Geometry.GeometryCase
                    Case "Case1_2"
                        Dim c1d2sg As Project.Case1Dot2SlabGeometrie = _Pos.Geometry.GetComponent(Of Project.Case1Dot2SlabGeometrie)()
                        .OutTextRowf(g, My.Resources.PagePrintingResultsRes.SlabWidth, False)
                        .OutTextRowf(g, String.Format("</tab[{0}]/>{1} = {2} {3}", _TabStop, "B", locAppMeasureUnit.ValueToStringWithFormat(c1d2sg.B(locAppMeasureUnit.SlabLinearUnit), Contract.EVarNameID.B), locAppMeasureUnit.SlabLinearUnit.Symbol))
                    Case "Case1_3"
                        Dim c1d3sg As Project.Case1Dot3SlabGeometrie = _Pos.Geometry.GetComponent(Of Project.Case1Dot3SlabGeometrie)()
                    Case "Case2"
                        DrawInputGeoCase2(g, lengthAthSlab, _TabStop)
                    Case "Case3"
                        DrawInputGeoCase3(g, lengthAthSlab, _TabStop)
                    Case "Case4"
                        DrawInputGeoCase4(g, lengthAthSlab, _TabStop)
                    Case "Case5"
                        DrawInputGeoCase5(g, lengthAthSlab, _TabStop)
                    Case "Case6"
                        DrawInputGeoCase6(g, lengthAthSlab, _TabStop)
                    Case Else
                End Select

                ' Cases 3, 4 and 5 print two concrete-cover rows, nomC formatted with the nomCx id
                ' and then nomCy, both under the same ConcreteCover heading. All other cases print
                ' one nomC row.
                Select Case _Pos.Geometry.GeometryCase
                    Case "Case3", "Case4", "Case5"
                        Dim caseSG As Project.CaseSlabGeomerie = _Pos.Geometry.GetComponent(Of Project.CaseSlabGeomerie)()
                        .OutTextRowf(g, My.Resources.PagePrintingResultsRes.ConcreteCover, False)
                        .OutTextRowf(g, String.Format("</tab[{0}]/>{1} {2}", _TabStop, locAppMeasureUnit.ValueToStringWithFormat(caseSG.nomC(locAppMeasureUnit.MainLinearUnit), Contract.EVarNameID.nomCx), locAppMeasureUnit.MainLinearUnit.Symbol))
                        .OutTextRowf(g, My.Resources.PagePrintingResultsRes.ConcreteCover, False)
                        .OutTextRowf(g, String.Format("</tab[{0}]/>{1} {2}", _TabStop, locAppMeasureUnit.ValueToStringWithFormat(caseSG.nomCy(locAppMeasureUnit.MainLinearUnit), Contract.EVarNameID.nomCy), locAppMeasureUnit.MainLinearUnit.Symbol))
                    Case Else
                        Dim caseSG As Project.CaseSlabGeomerie = _Pos.Geometry.GetComponent(Of Project.CaseSlabGeomerie)()
                        .OutTextRowf(g, My.Resources.PagePrintingResultsRes.ConcreteCover, False)
                        .OutTextRowf(g, String.Format("</tab[{0}]/>{1} {2}", _TabStop, locAppMeasureUnit.ValueToStringWithFormat(caseSG.nomC(locAppMeasureUnit.MainLinearUnit), Contract.EVarNameID.nomC), locAppMeasureUnit.MainLinearUnit.Symbol))
                End Select

                ' Validation messages 60003 and 60004, when present, are each preceded by a blank
                ' row and word-wrapped through printString. Only the first message with each ID is
                ' used.
                Dim ele As List(Of Contract.IValidatingMessage) = _Validating.MessageList
                Dim mess = ele.Where(Function(n) n.ID = "60003").FirstOrDefault()
                If mess IsNot Nothing Then
                    .OutTextRow(False)
                    printString(g, "{0}", mess.Text)
                End If
                ele = _Validating.MessageList
                mess = ele.Where(Function(n) n.ID = "60004").FirstOrDefault()
                If mess IsNot Nothing Then
                    .OutTextRow(False)
                    printString(g, "{0}", mess.Text)
                End If

                .OutTextRow(False)

                ' Cases 2–6 print the FEM spring constants. Each has a label row at _Tabstop2 with
                ' name and subscript from TVName, then its value at _TabStop in the configured
                ' stiffness unit.
                Select Case _Pos.Geometry.GeometryCase
                    Case "Case2", "Case3", "Case4", "Case5", "Case6"
                        .OutTextRowf(g, String.Format("</UNL/{0}/>", My.Resources.PagePrintingResultsRes.SupportReactionCalculatedByFEM))

                        .OutTextRowf(g, My.Resources.PagePrintingResultsRes.SpringConstant, False)
                        Dim spr As Project.SpringConstant = _Pos.Bearing.GetComponent(Of Project.SpringConstant)()

                        .OutTextRowf(g, String.Format("</tab[{0}]/>{1}", _Tabstop2, String.Format("{0} {1}</BOT/{2}/>", My.Resources.PagePrintingResultsRes.VerticalSupportWithCz, TVName.getName("Cvz"), TVName.getIndex("Cvz"))), False)

                        ' The {1:0} format prints the stiffness without decimals. For example,
                        ' 12345.6 becomes 12346.
                        .OutTextRowf(g, String.Format("</tab[{0}]/>{1:0} {2}", _TabStop, spr.Cvz(locAppMeasureUnit.CvzSpringStiffnessUnit), locAppMeasureUnit.CvzSpringStiffnessUnit.Symbol))

                        .OutTextRowf(g, String.Format("</tab[{0}]/>{1}", _Tabstop2, String.Format("{0} {1}</BOT/{2}/>", My.Resources.PagePrintingResultsRes.TorsionSpringWithCph, TVName.getName("Cm"), TVName.getIndex("Cm"))), False)
                        .OutTextRowf(g, String.Format("</tab[{0}]/>{1:0} {2}", _TabStop, spr.Cm(locAppMeasureUnit.CmTorsionalStiffnessUnit), locAppMeasureUnit.CmTorsionalStiffnessUnit.Symbol))
                    Case Else
                End Select
                ele = _Validating.MessageList
                mess = ele.Where(Function(n) n.ID = "20260").FirstOrDefault()
                If mess IsNot Nothing Then
                    .OutTextRow(False)
                    printString(g, "{0}", mess.Text)
                End If
                ' What follows depends on whether GetComponentObject finds both a
                ' Case2SlabGeometrie and an hHitGeometry component. With both, the stiff-beam
                ' note, materials, steel and, for cases 2–6, the load, load case and combination
                ' listings are printed. Otherwise a shorter material block and the case printer's
                ' PrintLoadsHit2 follow.
                Dim c2sg As Project.Case2SlabGeometrie = _Pos.Geometry.GetComponentObject(Of Project.Case2SlabGeometrie)()
                Dim hc2sg As Project.hHitGeometry = _Pos.Geometry.GetComponentObject(Of Project.hHitGeometry)()
                Dim lengthUnit = CType(CType(ServiceContainer.GetService(Of IMeasureUnitService)(), Project.IHitMeasurementService), Project.IHitMeasurement).MainLinearUnit
                If c2sg IsNot Nothing AndAlso hc2sg IsNot Nothing Then

                    .OutTextRow(False)
                    ' Design code NL gets its own support note, US HIT2 its own wording, and every
                    ' other code the default stiff-beam note.
                    If _Pos.GeneralStatements.DesignCode = "NL" Then
                        printString(g, "{0}", My.Resources.PagePrintingResultsRes.IfThereIsNoStiffBeamOrWallBelowTheFoorSideToWhichTheBalconyWillBeConnectedTheSupportHasToBeDesignedAccordingToChapter5OfKOMOCertificate22459)

                    Else
                        If _Pos.GeneralStatements.DesignCode = "US HIT2" Then
                            printString(g, "{0}", My.Resources.PagePrintingResultsRes.TheSoftwareAssumesTheExistenceOfAStiffBeamICC)
                        Else
                            printString(g, "{0}", My.Resources.PagePrintingResultsRes.TheSoftwareAssumesTheExistenceOfAStiffBeam)
                        End If
                    End If
                    ' The multi-part note appears only for a multi-piece bearing under DIN 1045-1
                    ' (2006) or BS.
                    If _Pos.Bearing.GetComponent(Of Project.HitBearingBase)().Piece = Project.BearingPieceType.Multipiece And (_Pos.GeneralStatements.DesignCode = "DIN 1045-1 (2006)" Or _Pos.GeneralStatements.DesignCode = "BS") Then
                        .OutTextRow(False)
                        printString(g, "{0}", My.Resources.PagePrintingResultsRes.TheChosenSystemWithAMultiPartLineSupportDividedIntoManyParts)
                    End If

                    .OutTextRow(False)

                    .OutTextRowf(g, String.Format("</UNL/{0}/>", My.Resources.PagePrintingResultsRes.BuildingMaterial))
                    ' US HIT2 labels both concrete names as f'c in psi. Other codes print the
                    ' names alone after the tab.
                    If _Pos.GeneralStatements.DesignCode = "US HIT2" Then
                        .OutTextRowf(g, String.Format("{1}</tab[{0}]/>f'c = {2} psi", _TabStop, My.Resources.PagePrintingResultsRes.ConcreteSlab, _Pos.GeneralStatements.ConcreteSlab.Name))
                        .OutTextRowf(g, String.Format("{1}</tab[{0}]/>f'c = {2} psi", _TabStop, My.Resources.PagePrintingResultsRes.Concrete, _Pos.GeneralStatements.Concrete.Name))
                    Else
                        .OutTextRowf(g, String.Format("{1}</tab[{0}]/>{2}", _TabStop, My.Resources.PagePrintingResultsRes.ConcreteSlab, _Pos.GeneralStatements.ConcreteSlab.Name))
                        .OutTextRowf(g, String.Format("{1}</tab[{0}]/>{2}", _TabStop, My.Resources.PagePrintingResultsRes.Concrete, _Pos.GeneralStatements.Concrete.Name))
                    End If

                    ' Steel is printed directly after the two concrete rows.
                    PrintSteel(g)

                    ' The three listings are delegated to the case printer in this order and print
                    ' only for cases 2–6.
                    Select Case _Pos.Geometry.GeometryCase
                        Case "Case2", "Case3", "Case4", "Case5", "Case6"
                            _SpecificPrinting.PrintLoads(g, Page)
                            _SpecificPrinting.PrintLoadCases(g, Page)
                            _SpecificPrinting.PrintLoadCaseCombinations(g, Page)
                        Case Else
                            ' nix tun.
                    End Select
                Else
                    ' In this branch US HIT2 appends psi without the f'c label. Outside US HIT2,
                    ' the second concrete row is omitted for Case1_3.
                    .OutTextRow(False)
                    .OutTextRowf(g, String.Format("</UNL/{0}/>", My.Resources.PagePrintingResultsRes.BuildingMaterial))
                    If _Pos.GeneralStatements.DesignCode = "US HIT2" Then
                        .OutTextRowf(g, String.Format("{1}</tab[{0}]/>{2} psi", _TabStop, My.Resources.PagePrintingResultsRes.ConcreteSlab, _Pos.GeneralStatements.ConcreteSlab.Name))
                        .OutTextRowf(g, String.Format("{1}</tab[{0}]/>{2} psi", _TabStop, My.Resources.PagePrintingResultsRes.Concrete, _Pos.GeneralStatements.Concrete.Name))
                    Else
                        .OutTextRowf(g, String.Format("{1}</tab[{0}]/>{2}", _TabStop, My.Resources.PagePrintingResultsRes.ConcreteSlab, _Pos.GeneralStatements.ConcreteSlab.Name))
                        If _Pos.Geometry.GeometryCase <> "Case1_3" Then
                            .OutTextRowf(g, String.Format("{1}</tab[{0}]/>{2}", _TabStop, My.Resources.PagePrintingResultsRes.Concrete, _Pos.GeneralStatements.Concrete.Name))
                        End If
                    End If

                    PrintSteel(g)
                    ' The case printer's PrintLoadsHit2 replaces the three load listings used in
                    ' the other branch.
                    _SpecificPrinting.PrintLoadsHit2(g, Page)
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Prints the reinforcing steel row. For A HIT2 and ÖNorm01 the text comes from two flags;
    ''' every other code prints the Steel text of the current DesignCode.
    ''' </summary>
    Private Sub PrintSteel(ByRef g As Graphics)
        If _Pos.GeneralStatements.DesignCode.Equals("A HIT2") Or _Pos.GeneralStatements.DesignCode.Equals("ÖNorm01") Then
            Dim hitSelection As Contract.IHitSelection = ServiceContainer.GetService(Of Contract.IHitSelection)()
            Dim allowedB550B As Boolean = False

            ' True when at least one entry of the position element list implements
            ' IHit2SumElements.
            Dim existsHit2Element = hitSelection.PosElementList _
                .Where(Function(s) TypeOf s Is Contract.IHit2SumElements) _
                .Select(Function(s) s).ToList.Count > 0

            ' The nested IIf maps the two flags: both True gives B550B/B500B, only allowedB550B
            ' gives B550B, anything else gives B500B.
            Dim steel As String = CStr(IIf(allowedB550B And existsHit2Element, "B550B/B500B", IIf(allowedB550B, "B550B", "B500B")))

            _PageFrame.OutTextRowf(g, String.Format("{1}</tab[{0}]/>{2}", _TabStop, My.Resources.PagePrintingResultsRes.ReinforcingSteel, steel))
        Else
            Dim DesignApproval As String

            ' Same service lookup as the approval in DrawInput, but reading the Steel text
            ' instead.
            DesignApproval = CType(ServiceContainer.GetService(Of IDesignCodeService)().Code, Project.DesignCode).Steel
            _PageFrame.OutTextRowf(g, String.Format("{1}</tab[{0}]/>{2}", _TabStop, My.Resources.PagePrintingResultsRes.ReinforcingSteel, DesignApproval))
        End If
    End Sub

    ''' <summary>
    ''' Word-wraps str into rows of about one line's character count and prints each row through
    ''' format. Nothing or an empty string prints nothing.
    ''' </summary>
    Protected Sub printString(ByRef g As Graphics, ByRef format As String, ByRef str As String)
        If str Is Nothing OrElse str.Length = 0 Then
            Exit Sub
        End If

        With _PageFrame
            Dim txtArray() As String = str.Split(" "c)
            Dim txt As String = txtArray(0)
            ' Line capacity is estimated from the width of ten lowercase letters. For example, a
            ' client width of 180 with "abcdefghij" measuring 20 gives 180 / 20 × 10 = 90
            ' characters. A format containing BOLD (case-sensitive) lowers this by 8.
            Dim length As Integer = CInt(.ClientBound.Width / g.MeasureString("abcdefghij", .Font).Width * 10.0F)
            If format.Contains("BOLD") Then
                length -= 8
            End If

            ' A word joins the current row when the row is empty, or when row length plus word
            ' length (the joining space not counted) stays below the limit. Otherwise the row is
            ' printed and cleared.
            For i As Integer = 1 To txtArray.Length - 1
                Dim newLength As Integer = txt.Length + txtArray(i).Length
                If txt.Length = 0 OrElse newLength < length Then
                    If txt <> String.Empty Then
                        txt &= " "
                    End If
                    txt &= txtArray(i)
                Else
                    .OutTextRowf(g, String.Format(format, txt))
                    txt = String.Empty
                    ' The index is decremented so the same word is retried on the now empty row.
                    ' An empty row always accepts a word, so an over-long word gets a row of its
                    ' own instead of looping.
                    i -= 1
                End If
            Next

            ' The last row is printed after the loop, so text without spaces produces exactly one
            ' row.
            .OutTextRowf(g, String.Format(format, txt))
        End With
    End Sub

    ''' <summary>
    ''' Unlike printString, wrapping is left to OutTextMultiRowf, with the formatted text wrapped in
    ''' bold markup.
    ''' </summary>
    Protected Sub printStringBold(ByRef g As Graphics, ByRef format As String, ByRef str As String)
        If str Is Nothing OrElse str.Length = 0 Then
            Exit Sub
        End If

        _PageFrame.OutTextMultiRowf(g, String.Format(format, str), "</BOLD/{0}/>")
    End Sub

    ''' <summary>
    ''' Prints the first validation message whose ID is among validationIds, line by line in bold.
    ''' When none matches nothing is written, which DrawInput detects from the unchanged row.
    ''' </summary>
    Protected Sub printValidationMessage(ByVal g As System.Drawing.Graphics, ByVal ParamArray validationIds() As String)

        ' Calling it without any ID throws an ArgumentException.
        If validationIds Is Nothing OrElse validationIds.Length = 0 Then
            Throw New ArgumentException("Es sollte mindestens eine ValidierungsId angegeben werden")
        End If

        ' Contains on the ID array makes the order of the given IDs irrelevant. The list order
        ' decides which message wins.
        Dim message As Contract.IValidatingMessage =
            Me._Validating.MessageList.Where(Function(p) validationIds.Contains(p.ID)).FirstOrDefault()

        If message IsNot Nothing Then
            ' Splitting on each character of Environment.NewLine turns a CR LF pair into an empty
            ' entry between the two lines. RemoveAll below drops those and whitespace-only lines,
            ' so no blank bold rows are printed.
            Dim text As List(Of String) = New List(Of String)(message.Text.Split(Environment.NewLine.ToCharArray()))

            'Leere Elemente entfernen
            text.RemoveAll(Function(p) String.IsNullOrWhiteSpace(p))

            For Each item As String In text
                printStringBold(g, "{0}", item)
            Next

        End If
    End Sub

    ''' <summary>
    ''' Lists the chosen elements under an italic heading. With LongCalculationResults the listing
    ''' goes by laying section. Otherwise each entry of the position element list is dispatched by
    ''' its interface to the matching Draw routine, and entries of any other type are skipped.
    ''' </summary>
    Private Sub DrawElements(ByVal g As System.Drawing.Graphics, ByVal tabStop As Integer)
        With _PageFrame
            .OutTextRow(False)
            .OutTextRowf(g, String.Format("</ITA/{0}/>", My.Resources.PagePrintingResultsRes.ChoosenHITelementsForAllPositions))
            ' A maximum utilisation of 1.01 or more is stated as a percentage, e.g. 1.05 is passed
            ' as 105.
            If _Pos.GeneralStatements.MaximumUtilization >= 1.01 Then
                .OutTextRowf(g, String.Format(My.Resources.Resources.TheUserAllowsAMaxUtilizationUpToFormat, _Pos.GeneralStatements.MaximumUtilization * 100))
            End If

            Dim hitSelection As Contract.IHitSelection = ServiceContainer.GetService(Of Contract.IHitSelection)()
            Dim PosCount As String = String.Empty
            ' With more than one identical position the count prefixes each element row. For
            ' example, 3 positions give "3 * ".
            If _Pos.Count > 1 Then
                PosCount = String.Format("{0} * ", _Pos.Count)
            End If

            ' The long listing is organised by laying section. The short listing below walks the
            ' element list in its stored order.
            If _PrintOptions.LongCalculationResults Then
                DrawLongCalculationResults(g, tabStop, PosCount)
            Else
                For i As Integer = 0 To hitSelection.PosElementList.Count - 1

                    If TypeOf hitSelection.PosElementList(i) Is Contract.IHit2SumElements Then
                        DrawHit2Elements(g, tabStop, CType(hitSelection.PosElementList(i), Contract.IHit2SumElements), PosCount, _Pos)
                    ElseIf TypeOf hitSelection.PosElementList(i) Is Contract.IHTSumElements Then
                        DrawHTElements(g, tabStop, CType(hitSelection.PosElementList(i), Contract.IHTSumElements), PosCount, _Pos)
                    ElseIf TypeOf hitSelection.PosElementList(i) Is Contract.ITASumElements Then
                        DrawTAElements(g, tabStop, CType(hitSelection.PosElementList(i), Contract.ITASumElements), PosCount, _Pos)
                    ElseIf TypeOf hitSelection.PosElementList(i) Is Contract.Sc.IScSumElements Then
                        DrawScElements(g, tabStop, CType(hitSelection.PosElementList(i), Contract.Sc.IScSumElements), PosCount, _Pos)
                    End If

                Next
            End If

            ' Case 3 adds a multi-row note after all elements.
            If _Pos.Geometry.GeometryCase = "Case3" Then
                .OutTextRow(False)
                .OutTextMultiRowf(g, My.Resources.PagePrintingResultsRes.UsingDalnonoInsulatedConnectionHIT2ZVAndHITBQZ)
            End If

        End With
    End Sub

    ''' <summary>
    ''' Prints one element block. The position label is written with False, and the circled position
    ''' number is then drawn at the frame's current point. The bold count and type follow at
    ''' tabStop; static forces and the EN 1992-1 warning follow when forces exist, and the guidance
    ''' notes always.
    ''' </summary>
    Private Sub DrawHit2Elements(ByVal g As System.Drawing.Graphics, ByVal tabStop As Integer, ByVal sumElement As Contract.IHit2SumElements, ByVal PosCount As String, ByVal pos As Project.HitPosition)
        With _PageFrame
            .OutTextRowf(g, String.Format("{0}  ", My.Resources.PagePrintingResultsRes.Position), False)
            DrawCircledString(g, sumElement.Position)

            ' With PosCount "3 * " and Count 4 the bold text is "3 * 4 x " followed by the type.
            ' With Count 0 only PosCount and the type appear, because that format skips {2}.
            If sumElement.Count > 0 Then
                .OutTextRowf(g, String.Format("</tab[{0}]/></BOLD/{1}{2} x {3}/> ", tabStop, PosCount, sumElement.Count, sumElement.Type, sumElement.Weight.ToString("0.0#")))
            Else
                .OutTextRowf(g, String.Format("</tab[{0}]/></BOLD/{1}{3}/> ", tabStop, PosCount, sumElement.Count, sumElement.Type, sumElement.Weight.ToString("0.0#")))
            End If

            ' Without static forces neither the check rows nor the VRd warning are printed.
            If sumElement.StaticForces IsNot Nothing Then
                DrawHit2ElementsStaticForces(g, tabStop, sumElement)
                If sumElement.Is1_3VRdStatisfied = False Then
                    ' The warning gets a narrow no-break space (U+202F) between EN and 1992-1, so
                    ' the standard number stays together when the text wraps.
                    .OutTextMultiRowf(g, tabStop, My.Resources.Resources.EN_1992_1_WARNING.Replace("EN 1992-1", String.Format("EN{0}1992-1", ChrW(8239))))
                End If
            End If

            ' Guidance notes depend only on the element type and flags, so they print even when no
            ' forces are available.
            DrawHit2ElementsAdditionalGuidance(g, tabStop, sumElement)

        End With
    End Sub

    ''' <summary>
    ''' Adds notes decided by the element's type string and flags. Each matching condition prints
    ''' its own multi-row note at tabStop, so an element can receive several.
    ''' </summary>
    Private Sub DrawHit2ElementsAdditionalGuidance(ByVal g As System.Drawing.Graphics, ByVal tabStop As Integer, ByVal sumElement As Contract.IHit2Element)
        With _PageFrame

            ' A type containing -SK prints either the height-offset SK note, when the element has
            ' a height offset, or the special-construction note.
            If sumElement.Type.Contains("-SK") Then
                If TypeOf sumElement Is Contract.IHit2Element AndAlso CType(sumElement, Contract.IHit2Element).HeightOffset <> Contract.HeightOffsetType.None Then
                    .OutTextMultiRowf(g, tabStop, My.Resources.PagePrintingResultsRes.HeightOffsetSKInfo)
                Else
                    .OutTextMultiRowf(g, tabStop, My.Resources.PagePrintingResultsRes.ThisHITElementMustBeManufacturedAsSpecialConstructionPleaseContactOurTechnicalSupport)
                End If
            End If

            ' Elements flagged IsElementOnTheHead get the upside-down installation note.
            If sumElement.IsElementOnTheHead Then
                .OutTextMultiRowf(g, tabStop, My.Resources.PagePrintingResultsRes.OneOfTheTwoHITDDCornerElementsHasToBeInstalledUpsideDownToPreventBarCollision)
            End If

            ' A type containing -OU or -OD gets the site-reinforcement note.
            If sumElement.Type.Contains("-OU") Or sumElement.Type.Contains("-OD") Then
                .OutTextMultiRowf(g, tabStop, My.Resources.PagePrintingResultsRes.ElementsWithAnchorHeadRequireAdditionalSiteReinforcement)
            End If
            ' Es ist nicht abschätzbar welches Scherfeld zu wählen ist.
            If TypeOf sumElement Is Contract.IHit2Element AndAlso CType(sumElement, Contract.IHit2Element).HeightOffset <> Contract.HeightOffsetType.None Then
                ' The edge-failure note needs a VersaBar offset, one of the four main types
                ' listed, and a non-null ConcreteEdgeFailure.
                If CType(sumElement, Contract.IHit2Element).HeightOffset = Contract.HeightOffsetType.VersaBar AndAlso (sumElement.MainType = "MVX" Or sumElement.MainType = "MVXL" Or sumElement.MainType = "ZVX" Or sumElement.MainType = "ZDX") AndAlso sumElement.ConcreteEdgeFailure IsNot Nothing Then
                    ' The pattern takes the two digits after the first two digits following the
                    ' type code. For example, "HIT-HP MVX-1005" yields 05 and prints the note,
                    ' while "HIT-SP ZVX-1000" yields 00 and prints nothing; types that do not
                    ' match print nothing.
                    Dim m As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(sumElement.Type, "HIT-(HP|SP) \w{3,4}-\d{2}(?<CSB>\d{2})")
                    If m.Success AndAlso m.Groups("CSB").Value <> "00" Then
                        ' The note is formatted with symbol markup and 0.7. The utilisation Beta
                        ' is appended with the custom format " 0.##%", so 0.8234 becomes "
                        ' 82.34%".
                        .OutTextMultiRowf(g, tabStop,
                                          String.Format(My.Resources.PagePrintingResultsRes.TheProofOfConcreteEdgeFailureWithReducedResistance0100HasBeenDoneSeparately, "</SYM/Y/></BOT/BK/>", 0.7) &
                                          String.Format(" ({0}{1: 0.##%})", My.Resources.PagePrintingResultsRes.Utilization, sumElement.ConcreteEdgeFailure.Beta))
                    End If
                ElseIf CType(sumElement, Contract.IHit2Element).HeightOffset = Contract.HeightOffsetType.Rectangular AndAlso sumElement.MainType = "MVX" AndAlso Not sumElement.Type.Contains("-SK") Then
                    ' A rectangular offset on an MVX type without -SK gets the
                    ' connection-situation note instead.
                    .OutTextMultiRowf(g, tabStop, My.Resources.PagePrintingResultsRes.TheCalculatedLoadCapacitiesOnlyApplyToTheSelectedConnectionSituation)
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Same header rows as DrawHit2Elements. Force checks are printed only when StaticForces is an
    ''' IHTForces.
    ''' </summary>
    Private Sub DrawHTElements(ByVal g As System.Drawing.Graphics, ByVal tabStop As Integer, ByVal sumElement As Contract.IHTSumElements, ByVal PosCount As String, ByVal pos As Project.HitPosition)
        With _PageFrame
            .OutTextRowf(g, String.Format("{0}  ", My.Resources.PagePrintingResultsRes.Position), False)
            DrawCircledString(g, sumElement.Position)

            If sumElement.Count > 0 Then
                .OutTextRowf(g, String.Format("</tab[{0}]/></BOLD/{1}{2} x {3}/> ", tabStop, PosCount, sumElement.Count, sumElement.Type, sumElement.Weight.ToString("0.0#")))
            Else
                .OutTextRowf(g, String.Format("</tab[{0}]/></BOLD/{1}{3}/> ", tabStop, PosCount, sumElement.Count, sumElement.Type, sumElement.Weight.ToString("0.0#")))
            End If

            ' The type test guards the later assignment of StaticForces to IHTForces inside
            ' DrawHTElementsStaticForces.
            If sumElement.StaticForces IsNot Nothing AndAlso TypeOf (sumElement.StaticForces) Is Contract.IHTForces Then
                DrawHTElementsStaticForces(g, tabStop, sumElement)
            End If
        End With
    End Sub

    ''' <summary>
    ''' TA elements print only the header row. No force check is shown for them here or in the long
    ''' listing.
    ''' </summary>
    Private Sub DrawTAElements(ByVal g As System.Drawing.Graphics, ByVal tabStop As Integer, ByVal sumElement As Contract.ITASumElements, ByVal PosCount As String, ByVal pos As Project.HitPosition)
        With _PageFrame
            .OutTextRowf(g, String.Format("{0}  ", My.Resources.PagePrintingResultsRes.Position), False)
            DrawCircledString(g, sumElement.Position)

            If sumElement.Count > 0 Then
                .OutTextRowf(g, String.Format("</tab[{0}]/></BOLD/{1}{2} x {3}/> ", tabStop, PosCount, sumElement.Count, sumElement.Type, sumElement.Weight.ToString("0.0#")))
            Else
                .OutTextRowf(g, String.Format("</tab[{0}]/></BOLD/{1}{3}/> ", tabStop, PosCount, sumElement.Count, sumElement.Type, sumElement.Weight.ToString("0.0#")))

            End If
        End With
    End Sub

    ''' <summary>
    ''' Same header rows as the other element types. Force checks are printed only when StaticForces
    ''' is an IScForces.
    ''' </summary>
    Private Sub DrawScElements(ByVal g As System.Drawing.Graphics, ByVal tabStop As Integer, ByVal sumElement As Contract.Sc.IScSumElements, ByVal PosCount As String, ByVal pos As Project.HitPosition)
        With _PageFrame
            .OutTextRowf(g, String.Format("{0}  ", My.Resources.PagePrintingResultsRes.Position), False)
            DrawCircledString(g, sumElement.Position)

            If sumElement.Count > 0 Then
                .OutTextRowf(g, String.Format("</tab[{0}]/></BOLD/{1}{2} x {3}/> ", tabStop, PosCount, sumElement.Count, sumElement.Type, sumElement.Weight.ToString("0.0#")))
            Else
                .OutTextRowf(g, String.Format("</tab[{0}]/></BOLD/{1}{3}/> ", tabStop, PosCount, sumElement.Count, sumElement.Type, sumElement.Weight.ToString("0.0#")))
            End If

            ' The type test guards the later assignment to IScForces in
            ' DrawScElementsStaticForces.
            If sumElement.StaticForces IsNot Nothing AndAlso TypeOf (sumElement.StaticForces) Is Contract.Sc.IScForces Then
                DrawScElementsStaticForces(g, tabStop, sumElement)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Prints each laying section with a lettered circle, then every element of the section with
    ''' its position, x range and type, followed by the force checks that match the element's
    ''' interface.
    ''' </summary>
    Private Sub DrawLongCalculationResults(ByVal g As System.Drawing.Graphics, ByVal tabstop As Integer, ByVal PosCount As String)
        With _PageFrame

            Dim hitSelection As Contract.IHitSelection = ServiceContainer.GetService(Of Contract.IHitSelection)()

            ' Sections keep the order of LayingSelectionList. The letter is derived from the loop
            ' index.
            For i As Integer = 0 To hitSelection.LayingSelectionList.Count - 1
                Dim laying As Contract.ILayingSection = hitSelection.LayingSelectionList(i)
                .OutTextRowf(g, String.Format("</BOLD/{0}/>  ", My.Resources.SpecificPrintingRes.Layingsection), False)
                ' The section index is turned into a letter: ChrW(0 + 65) is A and index 1 gives
                ' B.
                DrawCircledString(g, CStr(ChrW(i + 65)))
                .OutTextRow(False)

                For k As Integer = 0 To laying.ElementList.Count - 1
                    Dim el As Contract.ISelectableHitElement = laying.ElementList(k)

                    .OutTextRowf(g, String.Format("{0}  ", My.Resources.PagePrintingResultsRes.Position), False)
                    ' The circled number is the Position of the element-list entry with the same
                    ' type, found by GetSumElement.
                    DrawCircledString(g, GetSumElement(el.Element).Position)
                    ' Example with tabstop 50: the range "xStart-xEnd mm" starts at tab 25 and the
                    ' bold type at tab 50.
                    .OutTextRowf(g, String.Format("</TAB[{0}]/>{2}-{3} mm</TAB[{1}]/></BOLD/{4}{5}/>", tabstop / 2, tabstop, el.xStart, el.xEnd, PosCount, el.Element.Type))

                    ' Dispatch uses the generic ISelectableHitElement interface. Hit2 elements
                    ' also get the VRd warning and guidance notes, while HT and Sc elements get
                    ' only their force checks.
                    If TypeOf el Is Contract.ISelectableHitElement(Of Contract.IHit2Element) Then
                        Dim element As Contract.IHit2Element = CType(el, Contract.ISelectableHitElement(Of Contract.IHit2Element)).Element
                        If element.StaticForces IsNot Nothing Then
                            DrawHit2ElementsStaticForces(g, tabstop, element)
                            If element.Is1_3VRdStatisfied = False Then
                                .OutTextMultiRowf(g, tabstop, My.Resources.Resources.EN_1992_1_WARNING.Replace("EN 1992-1", String.Format("EN{0}1992-1", ChrW(8239))))
                            End If
                        End If
                        DrawHit2ElementsAdditionalGuidance(g, tabstop, element)

                    ElseIf TypeOf el Is Contract.ISelectableHitElement(Of Contract.IHTElement) Then
                        Dim element As Contract.IHTElement = CType(el, Contract.ISelectableHitElement(Of Contract.IHTElement)).Element
                        If element.StaticForces IsNot Nothing Then
                            DrawHTElementsStaticForces(g, tabstop, element)
                        End If

                    ElseIf TypeOf el Is Contract.ISelectableHitElement(Of Contract.Sc.IScElement) Then
                        ' Sc elements print their checks only when forces exist, with the same
                        ' rows as the short listing.
                        Dim element As Contract.Sc.IScElement = CType(el, Contract.ISelectableHitElement(Of Contract.Sc.IScElement)).Element
                        If element.StaticForces IsNot Nothing Then
                            DrawScElementsStaticForces(g, tabstop, element)
                        End If
                    End If

                Next
            Next

        End With
    End Sub

    ''' <summary>
    ''' Prints the shear and moment checks for an element-list entry. MVXL types compute shear
    ''' utilisation here from the extreme forces, while other types use the governing values the
    ''' element already holds. The moment row always uses the element's precomputed values.
    ''' </summary>
    Private Sub DrawHit2ElementsStaticForces(ByVal g As System.Drawing.Graphics, ByVal tabStop As Integer, ByVal element As Contract.IHit2SumElements)
        Dim minV As Double
        Dim maxV As Double
        Dim minM As Double
        Dim maxM As Double
        ' For MVXL, min and max shear are read in kN/m from line forces or in kN from point
        ' forces. If StaticForces is neither, both stay 0 and no shear row is printed.
        If element.Type.Contains("MVXL") Then
            If TypeOf element.StaticForces Is Contract.IHit2StaticForcesLine Then
                Dim staticForces As Contract.IHit2StaticForcesLine = CType(element.StaticForces, Contract.IHit2StaticForcesLine)
                minV = staticForces.minV.Value(Meas.Lineload.kN_m)
                maxV = staticForces.maxV.Value(Meas.Lineload.kN_m)
                minM = staticForces.minM.Value(Meas.LineMoment.kNm_m)
                maxM = staticForces.maxM.Value(Meas.LineMoment.kNm_m)
            ElseIf TypeOf element.StaticForces Is Contract.IHit2StaticForcesPoint Then
                Dim staticForces As Contract.IHit2StaticForcesPoint = CType(element.StaticForces, Contract.IHit2StaticForcesPoint)
                minV = staticForces.minV.Value(Meas.Pointload.kN)
                maxV = staticForces.maxV.Value(Meas.Pointload.kN)
                minM = staticForces.minM.Value(Meas.PointMoment.kNm)
                maxM = staticForces.maxM.Value(Meas.PointMoment.kNm)
            End If

            ' The ±0.001 thresholds ignore numerically zero shear. Example: maxV = 20 kN/m,
            ' LoadFactor 1.2 and allow_Vplus = 48 give 20 × 1.2 / 48 = 0.5, printed as 50.00%.
            If maxV > 0.001 Then
                DrawHit2ElementsStaticForces_V(g, tabStop, element.unit_V, element.allow_Vplus, maxV * element.LoadFactor / element.allow_Vplus, maxV, element.LoadFactor)
            End If

            ' Negative shear is checked against allow_Vminus with the absolute ratio, so both
            ' directions can produce a row.
            If minV < -0.001 Then
                DrawHit2ElementsStaticForces_V(g, tabStop, element.unit_V, element.allow_Vminus, Math.Abs(minV * element.LoadFactor / element.allow_Vminus), minV, element.LoadFactor)
            End If

        Else
            ' Other types print one shear row using VRes_to_utiliz_V, utiliz_V and V_to_utiliz_V
            ' from the element.
            DrawHit2ElementsStaticForces_V(g, tabStop, element.unit_V, element.VRes_to_utiliz_V, element.utiliz_V, element.V_to_utiliz_V, element.LoadFactor)

        End If

        ' The moment row is printed for every type. DrawHit2ElementsStaticForces_M skips it when
        ' the governing moment is 0.
        DrawHit2ElementsStaticForces_M(g, tabStop, element.unit_M, element.MRes_to_utiliz_M, element.utiliz_M, element.M_to_utiliz_M, element.LoadFactor)

    End Sub

    ''' <summary>
    ''' Prints the HT checks as "resistance relation effect (utilisation)". The element type decides
    ''' which rows appear: no HT2 gives the parallel row, no HT1 the perpendicular row, and HT4 or
    ''' HT5 adds the moment row.
    ''' </summary>
    Private Sub DrawHTElementsStaticForces(ByVal g As System.Drawing.Graphics, ByVal tabStop As Integer, ByVal element As Contract.IHTElement)
        ' Relation symbol by utilisation: above 1.01 gives "<!", below 1 gives ">", and 1 to 1.01
        ' inclusive gives "=". For example, 0.85 gives ">", 1.005 gives "=", and 1.2 gives "<!".
        Dim utilizStr As Func(Of Double, String) = Function(utiliz As Double) As String
                                                       If utiliz > 1.01 Then
                                                           Return "<!"
                                                       ElseIf utiliz < 1 Then
                                                           Return ">"
                                                       Else
                                                           Return "="
                                                       End If
                                                   End Function
        Dim staticF As Contract.IHTForces = element.StaticForces
        Dim lineUnit As String = locAppMeasureUnit.Format(locAppMeasureUnit.LineloadUnit, Contract.EVarNameID.fx)

        ' A type containing HT1 therefore prints only the parallel row from this pair.
        If element.Type.Contains("HT2") = False Then
            Dim HSd As Double = staticF.HSd_parallel.Value(locAppMeasureUnit.PointloadUnit)
            Dim HRd As Double = element.HRdParallel.Value(locAppMeasureUnit.PointloadUnit)
            Dim utiliz As Double = element.utiliz_HII

            _PageFrame.OutTextRowf(g, String.Format("</tab[{0}]/>H</BOT/R,d/>|| = {1} {2} {3} {4} {5} = H</BOT/E,d/>|| ({6:0.00%})",
                                          tabStop,
                                          GetAbsText(HRd, lineUnit), locAppMeasureUnit.PointloadUnit.Symbol, utilizStr(utiliz), GetAbsText(HSd, lineUnit), locAppMeasureUnit.PointloadUnit.Symbol, utiliz))
        End If

        ' Perpendicular forces use the same point-load unit and the same relation and percent
        ' format.
        If element.Type.Contains("HT1") = False Then
            Dim HSd As Double = staticF.HSd_perpendicular.Value(locAppMeasureUnit.PointloadUnit)
            Dim HRd As Double = element.HRdPerpendicular.Value(locAppMeasureUnit.PointloadUnit)
            Dim utiliz As Double = element.utiliz_HL

            _PageFrame.OutTextRowf(g, String.Format("</tab[{0}]/>H</BOT/R,d/></SYM/#94/> = {1} {2} {3} {4} {5} = H</BOT/E,d/></SYM/#94/> ({6:0.00%})",
                                          tabStop,
                                          GetAbsText(HRd, lineUnit), locAppMeasureUnit.PointloadUnit.Symbol, utilizStr(utiliz), GetAbsText(HSd, lineUnit), locAppMeasureUnit.PointloadUnit.Symbol, utiliz))
        End If

        ' The moment row uses the point-moment unit and appears only for HT4 or HT5 types.
        If element.Type.Contains("HT4") Or element.Type.Contains("HT5") Then
            Dim MSd As Double = staticF.MSd.Value(locAppMeasureUnit.PointMomentUnit)
            Dim MRd As Double = element.MRd.Value(locAppMeasureUnit.PointMomentUnit)
            Dim utiliz As Double = element.utiliz_M

            _PageFrame.OutTextRowf(g, String.Format("</tab[{0}]/>M</BOT/R,d/> = {1} {2} {3} {4} {5} = M</BOT/E,d/> ({6:0.00%})",
                                          tabStop,
                                          GetAbsText(MRd, lineUnit), locAppMeasureUnit.PointMomentUnit.Symbol, utilizStr(utiliz), GetAbsText(MSd, lineUnit), locAppMeasureUnit.PointMomentUnit.Symbol, utiliz))
        End If

    End Sub

    ''' <summary>
    ''' Prints the Sc checks. The maximum shear row always appears, a maximum moment row for SDV
    ''' types, and a minimum moment row for every type without SZV. The same variables are reused
    ''' for each row after conversion to that row's unit.
    ''' </summary>
    Private Sub DrawScElementsStaticForces(ByVal g As System.Drawing.Graphics, ByVal tabStop As Integer, ByVal element As Contract.Sc.IScElement)
        Dim utilizStr As Func(Of Double, String) = Function(utilizer As Double) As String
                                                       If utilizer > 1.01 Then
                                                           Return "<!"
                                                       ElseIf utilizer < 1 Then
                                                           Return ">"
                                                       Else
                                                           Return "="
                                                       End If
                                                   End Function

        Dim staticF As Contract.Sc.IScForces = element.StaticForces

        ' Shear values are converted to the configured point-load unit before formatting. Negative
        ' numbers are shown between bars by GetAbsText.
        Dim pointUnit As String = locAppMeasureUnit.Format(locAppMeasureUnit.PointloadUnit, Contract.EVarNameID.fx)
        Dim maxVRd As Double = element.allow_Vplus.Value(locAppMeasureUnit.PointloadUnit)
        Dim maxVEd As Double = staticF.maxVEd.Value(locAppMeasureUnit.PointloadUnit)
        Dim utiliz As Double = element.utiliz_Vplus
        _PageFrame.OutTextRowf(g, String.Format("</tab[{0}]/>max V</BOT/Rd/> = {1} {2} {3} {4} {5} = max V</BOT/Ed/> ({6:0.00%})",
                                      tabStop,
                                      GetAbsText(maxVRd, pointUnit), locAppMeasureUnit.PointloadUnit.Symbol, utilizStr(utiliz), GetAbsText(maxVEd, pointUnit), locAppMeasureUnit.PointloadUnit.Symbol, utiliz))

        ' For SDV types the variables are switched to the point-moment unit and the positive
        ' moment resistance.
        If element.Type.Contains("SDV") Then
            pointUnit = locAppMeasureUnit.Format(locAppMeasureUnit.PointMomentUnit, Contract.EVarNameID.m)
            maxVRd = element.allow_Mplus.Value(locAppMeasureUnit.PointMomentUnit)
            maxVEd = staticF.maxMEd.Value(locAppMeasureUnit.PointMomentUnit)
            utiliz = element.utiliz_Mplus
            _PageFrame.OutTextRowf(g, String.Format("</tab[{0}]/>max M</BOT/Rd/> = {1} {2} {3} {4} {5} = max M</BOT/Ed/> ({6:0.00%})",
                                          tabStop,
                                          GetAbsText(maxVRd, pointUnit), locAppMeasureUnit.PointMomentUnit.Symbol, utilizStr(utiliz), GetAbsText(maxVEd, pointUnit), locAppMeasureUnit.PointMomentUnit.Symbol, utiliz))
        End If

        ' The minimum-moment row compares allow_Mminus with minMEd and is left out for SZV types.
        If element.Type.Contains("SZV") = False Then
            pointUnit = locAppMeasureUnit.Format(locAppMeasureUnit.PointMomentUnit, Contract.EVarNameID.m)
            maxVRd = element.allow_Mminus.Value(locAppMeasureUnit.PointMomentUnit)
            maxVEd = staticF.minMEd.Value(locAppMeasureUnit.PointMomentUnit)
            utiliz = element.utiliz_Mminus
            _PageFrame.OutTextRowf(g, String.Format("</tab[{0}]/>min M</BOT/Rd/> = {1} {2} {3} {4} {5} = min M</BOT/Ed/> ({6:0.00%})",
                                          tabStop,
                                          GetAbsText(maxVRd, pointUnit), locAppMeasureUnit.PointMomentUnit.Symbol, utilizStr(utiliz), GetAbsText(maxVEd, pointUnit), locAppMeasureUnit.PointMomentUnit.Symbol, utiliz))
        End If

    End Sub

    ''' <summary>
    ''' Same checks as the overload above, for a single IHit2Element taken from a laying section in
    ''' the long listing.
    ''' </summary>
    Private Sub DrawHit2ElementsStaticForces(ByVal g As System.Drawing.Graphics, ByVal tabStop As Integer, ByVal element As Contract.IHit2Element)
        Dim minV As Double
        Dim maxV As Double
        Dim minM As Double
        Dim maxM As Double

        If element.Type.Contains("MVXL") Then

            If TypeOf element.StaticForces Is Contract.IHit2StaticForcesLine Then
                Dim staticForces As Contract.IHit2StaticForcesLine = CType(element.StaticForces, Contract.IHit2StaticForcesLine)
                minV = staticForces.minV.Value(Meas.Lineload.kN_m)
                maxV = staticForces.maxV.Value(Meas.Lineload.kN_m)
                minM = staticForces.minM.Value(Meas.LineMoment.kNm_m)
                maxM = staticForces.maxM.Value(Meas.LineMoment.kNm_m)
            ElseIf TypeOf element.StaticForces Is Contract.IHit2StaticForcesPoint Then
                Dim staticForces As Contract.IHit2StaticForcesPoint = CType(element.StaticForces, Contract.IHit2StaticForcesPoint)

                minV = staticForces.minV.Value(Meas.Pointload.kN)
                maxV = staticForces.maxV.Value(Meas.Pointload.kN)
                minM = staticForces.minM.Value(Meas.PointMoment.kNm)
                maxM = staticForces.maxM.Value(Meas.PointMoment.kNm)
            End If

            ' Identical thresholds and ratios to the element-list overload. For example, minV =
            ' −15 kN, LoadFactor 1.0 and allow_Vminus = −30 give |−15 / −30| = 0.5.
            If maxV > 0.001 Then
                DrawHit2ElementsStaticForces_V(g, tabStop, element.unit_V, element.allow_Vplus, maxV * element.LoadFactor / element.allow_Vplus, maxV, element.LoadFactor)
            End If

            If minV < -0.001 Then
                DrawHit2ElementsStaticForces_V(g, tabStop, element.unit_V, element.allow_Vminus, Math.Abs(minV * element.LoadFactor / element.allow_Vminus), minV, element.LoadFactor)
            End If

        Else
            DrawHit2ElementsStaticForces_V(g, tabStop, element.unit_V, element.VRes_to_utiliz_V, element.utiliz_V, element.V_to_utiliz_V, element.LoadFactor)

        End If

        DrawHit2ElementsStaticForces_M(g, tabStop, element.unit_M, element.MRes_to_utiliz_M, element.utiliz_M, element.M_to_utiliz_M, element.LoadFactor)

    End Sub

    ''' <summary>
    ''' Prints one shear check row, converting resistance and effect from kN/m or kN into the
    ''' configured units. Nothing is printed when vValue is 0.
    ''' </summary>
    Private Sub DrawHit2ElementsStaticForces_V(ByVal g As System.Drawing.Graphics, ByVal tabStop As Integer, ByVal shearUnit As String, ByVal allowedV As Double, ByVal utilV As Double, ByVal vValue As Double, ByVal loadFactor As Double)
        With _PageFrame
            If vValue <> 0 Then
                Dim letter As String = "v"
                Dim minMax As String
                Dim unit As String
                Dim allowedInUnit As Double
                Dim valueInUnit As Double
                Dim AbsText As String
                ' A unit without "/" is a point load, so the letter becomes V. Line loads keep
                ' lowercase v.
                If shearUnit.IndexOf("/") < 0 Then
                    letter = letter.ToUpper
                End If

                ' Same relation symbols as the HT and Sc checks: above 1.01 is "<!", below 1 is
                ' ">", otherwise "=".
                Select Case utilV
                    Case Is > 1.01 : minMax = "<!"
                    Case Is < 1 : minMax = ">"
                    Case Else : minMax = "="
                End Select

                unit = shearUnit
                allowedInUnit = allowedV
                valueInUnit = vValue

                ' Values in kN/m are converted to the configured line-load unit. Any other unit
                ' string keeps the given unit and values unchanged, apart from the kN case below.
                Select Case shearUnit
                    Case "kN/m"
                        unit = locAppMeasureUnit.LineloadUnit.Symbol
                        allowedInUnit = Meas.Lineload.Convert(allowedV, Meas.Lineload.kN_m, locAppMeasureUnit.LineloadUnit)
                        valueInUnit = Meas.Lineload.Convert(vValue, Meas.Lineload.kN_m, locAppMeasureUnit.LineloadUnit)
                    Case "kN"
                        ' For kN the point unit is the part of the line-load symbol before "/".
                        ' For example, "kN/m" gives "kN", which is then looked up among the
                        ' point-load units. If no unit matches, kN is kept.
                        Dim match As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(locAppMeasureUnit.LineloadUnit.Symbol, "(?<Pointload>.*)\/.*")
                        If match.Success Then
                            Dim pointUnit = (From l In Meas.Pointload.GetUnits().OfType(Of Meas.MeasurementUnit(Of Meas.Pointload))() Where l.Symbol.Equals(match.Groups("Pointload").Value)).FirstOrDefault
                            If pointUnit IsNot Nothing Then
                                unit = pointUnit.Symbol
                                allowedInUnit = Meas.Pointload.Convert(allowedV, Meas.Pointload.kN, pointUnit)
                                valueInUnit = Meas.Pointload.Convert(vValue, Meas.Pointload.kN, pointUnit)
                            End If
                        End If
                End Select
                ' The format comes from the line-load unit even when the row is converted to a
                ' point unit.
                AbsText = locAppMeasureUnit.Format(locAppMeasureUnit.LineloadUnit, Contract.EVarNameID.fx)

                Dim varString As String

                ' Load factors up to 1.001 print the plain row. Larger factors also show the
                ' factored product and its parts. For example, factor 1.5 with 10.00 prints 15.00
                ' and "(|1.50 * 10.00|)".
                If loadFactor <= 1.001 Then
                    varString = "</tab[{0}]/>{1}</BOT/R,d/> = {2} {3} {4} {5} {3} = {1}</BOT/E,d/> ({6}%)"
                    .OutTextRowf(g, String.Format(varString, tabStop, letter, GetAbsText(allowedInUnit, AbsText), unit, minMax, GetAbsText(valueInUnit, AbsText), (utilV * 100).ToString("0.00")))
                Else
                    varString = "</tab[{0}]/>{1}</BOT/R,d/> = {2} {3} {4} {5} {3} (|{7} * {8}|) = {1}</BOT/E,d/> ({6}%)"
                    .OutTextRowf(g, String.Format(varString, tabStop, letter, GetAbsText(allowedInUnit, AbsText), unit, minMax, (loadFactor * valueInUnit).ToString("0.00#"), (utilV * 100).ToString("0.00"), loadFactor.ToString("0.00#"), valueInUnit.ToString(AbsText)))
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Prints one moment check row, converting from kNm/m or kNm like the shear row. Both
    ''' resistance and effect are negated before printing; for example, mValue = −12 is printed as
    ''' 12. Nothing is printed when mValue is 0.
    ''' </summary>
    Private Sub DrawHit2ElementsStaticForces_M(ByVal g As System.Drawing.Graphics, ByVal tabStop As Integer, ByVal momentUnit As String, ByVal allowedM As Double, ByVal utilM As Double, ByVal mValue As Double, ByVal loadFactor As Double)
        With _PageFrame
            If mValue <> 0 Then
                Dim letter As String = "m"
                Dim minMax As String
                Dim unit As String
                Dim allowedInUnit As Double
                Dim valueInUnit As Double
                Dim AbsText As String

                If momentUnit.IndexOf("/") < 0 Then
                    letter = letter.ToUpper
                End If

                ' The relation symbol is chosen from utilM with the same thresholds as the shear
                ' row.
                Select Case utilM
                    Case Is > 1.01 : minMax = "<!"
                    Case Is < 1 : minMax = ">"
                    Case Else : minMax = "="
                End Select

                unit = momentUnit

                ' The negation applies in every branch, so the unconverted values are printed with
                ' inverted sign as well.
                allowedInUnit = -allowedM
                valueInUnit = -mValue

                Select Case momentUnit
                    Case "kNm/m"
                        unit = locAppMeasureUnit.LineMomentUnit.Symbol
                        allowedInUnit = -Meas.LineMoment.Convert(allowedM, Meas.LineMoment.kNm_m, locAppMeasureUnit.LineMomentUnit)
                        valueInUnit = -Meas.LineMoment.Convert(mValue, Meas.LineMoment.kNm_m, locAppMeasureUnit.LineMomentUnit)
                    Case "kNm"
                        ' The point moment unit is the line-moment symbol up to "/", looked up
                        ' among the PointMoment units. If none matches, kNm and the negated
                        ' original values remain.
                        Dim match As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(locAppMeasureUnit.LineMomentUnit.Symbol, "(?<Pointload>.*)\/.*")
                        If match.Success Then
                            Dim pointUnit = (From l In Meas.PointMoment.GetUnits().OfType(Of Meas.MeasurementUnit(Of Meas.PointMoment))() Where l.Symbol.Equals(match.Groups("Pointload").Value)).FirstOrDefault
                            If pointUnit IsNot Nothing Then
                                unit = pointUnit.Symbol
                                allowedInUnit = -Meas.PointMoment.Convert(allowedM, Meas.PointMoment.kNm, pointUnit)
                                valueInUnit = -Meas.PointMoment.Convert(mValue, Meas.PointMoment.kNm, pointUnit)
                            End If
                        End If
                End Select
                AbsText = locAppMeasureUnit.Format(locAppMeasureUnit.LineMomentUnit, Contract.EVarNameID.m)

                Dim varString As String

                ' Unlike the shear row, the values are formatted with ToString directly, without
                ' the bars GetAbsText adds to negatives.
                If loadFactor <= 1.001 Then
                    varString = "</tab[{0}]/>{1}</BOT/R,d/> = {2} {3} {4} {5} {3} = {1}</BOT/E,d/> ({6}%)"
                    .OutTextRowf(g, String.Format(varString, tabStop, letter, allowedInUnit.ToString(AbsText), unit, minMax, valueInUnit.ToString(AbsText), (utilM * 100).ToString("0.00")))
                Else
                    varString = "</tab[{0}]/>{1}</BOT/R,d/> = {2} {3} {4} {5} {3} (|{7} * {8}|) = {1}</BOT/E,d/> ({6}%)"
                    .OutTextRowf(g, String.Format(varString, tabStop, letter, allowedInUnit.ToString(AbsText), unit, minMax, (loadFactor * valueInUnit).ToString(AbsText), (utilM * 100).ToString("0.00"), loadFactor.ToString("0.00#"), valueInUnit.ToString(AbsText)))
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Runs only with the CalculationResults option. The element list comes first, then the case
    ''' printer's sections in a fixed order.
    ''' </summary>
    Private Sub DrawCalculationResults(ByVal g As System.Drawing.Graphics, ByVal Page As Integer)
        If _PrintOptions.CalculationResults = True Then
            With _PageFrame

                ' The element list uses the narrower tab stop, the same one the static-force
                ' printer uses in ToDraw.
                DrawElements(g, _Tabstop2)

                ' The six case-printer sections follow in this order and continue on the shared
                ' frame cursor.
                _SpecificPrinting.PrintPreCamper(g, Page)
                _SpecificPrinting.PrintBuildingSiteReinforcement(g, Page)
                _SpecificPrinting.PrintSecondLoadCapacity(g, Page)
                _SpecificPrinting.PrintAdditionalHints(g, Page)
                _SpecificPrinting.PrintFireProtection(g, Page)
                _SpecificPrinting.PrintBuildingPhysics(g, Page)

            End With
        End If
    End Sub

    ''' <summary>
    ''' Draws a number in a small circle at the frame's current point, used for positions, laying
    ''' sections and legend entries. It draws only when the current row lies on the page being
    ''' rendered.
    ''' </summary>
    Private Sub DrawCircledString(ByVal g As System.Drawing.Graphics, ByVal text As String)
        With _PageFrame
            If .Page = .PageOfRow(.Row) Then
                ' The bound is a square of 0.9 row heights whose top is 0.95 row heights above the
                ' current Y. For example, row height 5 gives a 4.5-unit square from Y − 4.75 to Y
                ' − 0.25.
                Dim bound As New RectangleF(.Current.X, .Current.Y - 0.95F * .HeightRow, 0.9F * .HeightRow, 0.9F * .HeightRow)

                Using Font As New Font("Arial", 8)
                    ' A copy: Mono hands out GenericTypographic as one shared object.
                    Dim StingFormat As StringFormat = CType(StringFormat.GenericTypographic.Clone(), StringFormat)
                    StingFormat.LineAlignment = StringAlignment.Center
                    StingFormat.Alignment = StringAlignment.Center
                    ' The centre Y uses the width, which equals the height because the bound
                    ' is square.
                    ' Placed by moving the origin, as FString does (libgdiplus takes DrawString's point
                    ' in pixels whatever the page unit).
                    Dim state = g.Save()
                    g.TranslateTransform(bound.X + (bound.Width / 2), bound.Y + (bound.Width / 2))
                    g.DrawString(text, Font, Brushes.Black, 0, 0, StingFormat)
                    g.Restore(state)
                End Using
                ' The circle is drawn after the transform has been restored, so it uses the page
                ' coordinates of the same bound around the centred text.
                g.DrawEllipse(New Pen(Color.Black, 0.1F), bound.X, bound.Y, bound.Width, bound.Height)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Finds the element-list entry whose Type equals the element's Type by ordinal comparison. It
    ''' returns Nothing when no entry matches.
    ''' </summary>
    Private Function GetSumElement(ByVal element As Contract.IHitElement) As Contract.IHitSumElements
        Dim hitSelection As Contract.IHitSelection = ServiceContainer.GetService(Of Contract.IHitSelection)()
        Return hitSelection.PosElementList.FirstOrDefault(Function(e) String.Equals(e.Type, element.Type))
    End Function

    ''' <summary>
    ''' Chooses the graphics from the Graphic flags. Load, reaction and FEM graphics are limited to
    ''' cases other than Case1_1, Case1_2 and Case1_3, while the system graphic is decided by the
    ''' flag alone.
    ''' </summary>
    Private Sub DrawGraphics(ByVal g As System.Drawing.Graphics, ByVal Page As Integer)
        If _Pos.Geometry.GeometryCase <> "Case1_1" And _Pos.Geometry.GeometryCase <> "Case1_2" And _Pos.Geometry.GeometryCase <> "Case1_3" Then

            ' The test is true exactly when the flag's bits are already set. For example, Graphic
            ' = Load or Syst is unchanged by OR with Load, but changes when ORed with Fem.
            If _PrintOptions.Graphic = (_PrintOptions.Graphic Or Contract.Print.PrintGraphics.Elements_Load) Then
                DrawLoadGraphic(g, Page)
            End If

            If _PrintOptions.Graphic = (_PrintOptions.Graphic Or Contract.Print.PrintGraphics.Elements_ReactionForce) Then
                DrawReactionGraphics(g, Page, Graphic.FemReactionController.ReactionType.M)
                DrawReactionGraphics(g, Page, Graphic.FemReactionController.ReactionType.Vz)
            End If

            ' The FEM graphics always start on a new page.
            If _PrintOptions.Graphic = (_PrintOptions.Graphic Or Contract.Print.PrintGraphics.Elements_Fem) Then
                _PageFrame.NewPage()
                DrawFemGraphics(g, Page)
            End If
        End If

        ' DrawSystemGraphic still filters out Case1_1 and Case1_3 itself.
        If _PrintOptions.Graphic = (_PrintOptions.Graphic Or Contract.Print.PrintGraphics.Elements_Syst) Then
            DrawSystemGraphic(g, Page)
        End If

    End Sub

    ''' <summary>
    ''' Draws one FEM picture per load case in a grid on a fresh page, each labelled with the case
    ''' printer's load-case formula.
    ''' </summary>
    Private Sub DrawLoadGraphic(ByVal g As System.Drawing.Graphics, ByVal Page As Integer)
        Select Case _Pos.Geometry.GeometryCase

            Case "Case1_2"
                _PageFrame.NewPage()

            Case "Case2", "Case3", "Case4", "Case5", "Case6"
                With _PageFrame
                    ' Das 2-te und altenierende Seiten
                    If .Row > 1 Then
                        .NewPage()
                    End If

                    ' The grid is printed only when the current row lies on the page being
                    ' rendered. After the new page above it starts at the client top, not at the
                    ' current row.
                    If .Page = .PageOfRow(.Row) Then
                        ' The number of load cases is taken from the FEM instance's maxLF.
                        Dim loadCaseCount As Integer = SellaVia.FEM.FiniteElemente.GetInstance().maxLF

                        ' Two columns are used for five or more load cases, otherwise one.
                        Dim c As Integer = 2
                        If loadCaseCount < 5 Then
                            c = 1
                        End If

                        ' The row count is rounded up. For example, 7 load cases give c = 2 and r
                        ' = RoundUp(3.5) = 4.
                        Dim r As Integer = SellaVia.Math.MathPlus.RoundUp(Of Integer)(loadCaseCount / c)
                        Dim grafic As New RectangleF(0, 0, .ClientBound.Width / c, .ClientBound.Height / r)
                        ' Cells are capped to squares. For example, a 180 × 260 client area with 2
                        ' columns and 4 rows gives 90 × 65 cells.
                        grafic.Height = Math.Min(grafic.Width, grafic.Height)

                        Dim i As Integer = 0
                        Dim left As Single = .ClientBound.Left
                        Dim top As Single = .Current.Y

                        Dim IOP As Contract.IOptionsPrinting = Project.StaticServiceLocator.GetService(Of Contract.IOptionsService)().OptionsPrinting

                        Dim Gr = New Graphic.FEMGraphic(ServiceContainer.GetService(Of Graphic.GraphicService)().GetNewGraphicContainer())

                        Gr.Picture.Viewport.OptimizedForFax = _PrintOptions.OptimizedForFax
                        Gr.Picture.Viewport.SetMargin(1, 1)
                        Gr.Picture.Viewport.Font = New Font(IOP.FontFamily.Value, IOP.FontSize.Value)

                        Gr.Picture.BackColor = Color.White

                        Gr.InitPrinting("Loads")

                        Gr.Picture.Viewport.ColorBlackWhite = _PrintOptions.ColorBlackWhite
                        Gr.ReactionAdapter.Selection = Graphic.FemReactionController.SelectionType.LoadCases
                        Gr.ReactionAdapter.Representation = Graphic.FemReactionController.RepresentationType.NodeLoad
                        ' Cells are filled row by row. Once i passes loadCaseCount the remaining
                        ' cells stay empty and the outer loop stops.
                        For y As Integer = 1 To r
                            For x As Integer = 1 To c
                                i += 1
                                If i <= loadCaseCount Then
                                    grafic.X = .ClientBound.X + (x - 1) * grafic.Width
                                    grafic.Y = .ClientBound.Y + (y - 1) * grafic.Height

                                    Gr.Picture.Viewport.Size(grafic.X + 5, grafic.Y, grafic.Width - 10, grafic.Height, False)

                                    ' LoadCaseIndex is zero-based while GetLoadCaseFormula
                                    ' receives the one-based i, so cell 1 shows case index 0 with
                                    ' the label for 1.
                                    Gr.ReactionAdapter.LoadCaseIndex = i - 1

                                    Gr.CollisionTest(g)
                                    Gr.Picture.Reset()
                                    ' After the picture is printed, the label is drawn one text
                                    ' height above the cell's bottom-left corner.
                                    Gr.Picture.Print(g)

                                    ' Schreibe Label
                                    g.DrawString(_SpecificPrinting.GetLoadCaseFormula(i), Gr.Picture.Viewport.Font, Brushes.Black, grafic.X, grafic.Y + grafic.Height - g.MeasureString("A", Gr.Picture.Viewport.Font).Height)
                                End If
                            Next
                            If i > loadCaseCount Then
                                Exit For
                            End If
                        Next
                        ' The one FEMGraphic is reused for every cell and disposed after the grid.
                        Gr.Dispose()
                        Gr = Nothing

                    End If
                    ' Only one row is advanced after the grid.
                    .OutTextRow(g, "")
                End With
            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' Draws the extreme values of one reaction type as two stacked pictures on a fresh page:
    ''' minimum on top, maximum below. Each is labelled with the moment or shear unit.
    ''' </summary>
    Private Sub DrawReactionGraphics(ByVal g As System.Drawing.Graphics, ByVal Page As Integer, ByVal reactionType As Graphic.FemReactionController.ReactionType)
        Select Case _Pos.Geometry.GeometryCase
            Case "Case1_2"
                _PageFrame.NewPage()
            Case "Case2", "Case3", "Case4", "Case5", "Case6"

                With _PageFrame

                    ' Das 2-te und altenierende Seiten
                    If .Row > 1 Then
                        .NewPage()
                    End If

                    If .Page = .PageOfRow(.Row) Then

                        ' Fixed layout of two rows in one column. Each picture spans the client
                        ' width and is at most half the client height, capped to a square.
                        Dim loadCaseCount As Integer = 1
                        Dim r As Integer = 2
                        Dim c As Integer = 1
                        ' For example, a 180 × 260 client area gives 180 × 130 pictures.
                        Dim grafic As New RectangleF(0, 0, .ClientBound.Width, .ClientBound.Height / r)
                        grafic.Height = Math.Min(grafic.Width, grafic.Height)

                        Dim left As Single = .ClientBound.Left
                        Dim top As Single = .Current.Y

                        Dim IOP As Contract.IOptionsPrinting = Project.StaticServiceLocator.GetService(Of Contract.IOptionsService)().OptionsPrinting

                        Dim Gr = New Graphic.FEMGraphic(ServiceContainer.GetService(Of Graphic.GraphicService)().GetNewGraphicContainer())

                        Gr.Picture.Viewport.OptimizedForFax = _PrintOptions.OptimizedForFax
                        Gr.Picture.Viewport.SetMargin(1, 1)
                        Gr.Picture.Viewport.Font = New Font(IOP.FontFamily.Value, IOP.FontSize.Value)

                        Gr.Picture.BackColor = Color.White

                        Gr.InitPrinting("")

                        Gr.Picture.Viewport.ColorBlackWhite = _PrintOptions.ColorBlackWhite
                        ' Extreme selection with node-load representation. The row index picks Min
                        ' for the top picture and Max for the bottom one.
                        Gr.ReactionAdapter.Selection = Graphic.FemReactionController.SelectionType.Extreme
                        Gr.ReactionAdapter.Representation = Graphic.FemReactionController.RepresentationType.NodeLoad
                        For y As Integer = 1 To r
                            For x As Integer = 1 To c
                                grafic.X = .ClientBound.X + (x - 1) * grafic.Width
                                grafic.Y = .ClientBound.Y + (y - 1) * grafic.Height

                                Gr.Picture.Viewport.Size(grafic.X + 5, grafic.Y, grafic.Width - 10, grafic.Height, False)

                                Gr.ReactionAdapter.Reaction = reactionType

                                ' y = 1 selects the minima and y = 2 the maxima. No other values
                                ' occur because r is 2.
                                If y = 1 Then
                                    Gr.ReactionAdapter.ExtremeValue = Graphic.FemReactionController.ExtremeValueType.Min
                                ElseIf y = 2 Then
                                    Gr.ReactionAdapter.ExtremeValue = Graphic.FemReactionController.ExtremeValueType.Max
                                End If

                                Gr.Picture.Reset()
                                Gr.Picture.Print(g)

                                ' Labels name the extreme and the reaction type and append the
                                ' configured line-moment or line-load unit in brackets.
                                If reactionType = Graphic.FemReactionController.ReactionType.M And y = 1 Then
                                    ' Schreibe Label
                                    g.DrawString($"min M - {My.Resources.PagePrintingResultsRes.MinMoments} - [{locAppMeasureUnit.LineMomentUnit.Symbol}]", Gr.Picture.Viewport.Font, Brushes.Black, grafic.X, grafic.Y + grafic.Height - g.MeasureString("A", Gr.Picture.Viewport.Font).Height)
                                End If
                                If reactionType = Graphic.FemReactionController.ReactionType.M And y = 2 Then
                                    ' Schreibe Label
                                    g.DrawString($"max M - {My.Resources.PagePrintingResultsRes.MaxMoments} - [{locAppMeasureUnit.LineMomentUnit.Symbol}]", Gr.Picture.Viewport.Font, Brushes.Black, grafic.X, grafic.Y + grafic.Height - g.MeasureString("A", Gr.Picture.Viewport.Font).Height)
                                End If
                                If reactionType = Graphic.FemReactionController.ReactionType.Vz And y = 1 Then
                                    ' Schreibe Label
                                    g.DrawString($"min Vz - {My.Resources.PagePrintingResultsRes.MinShearForces} - [{locAppMeasureUnit.LineloadUnit.Symbol}]", Gr.Picture.Viewport.Font, Brushes.Black, grafic.X, grafic.Y + grafic.Height - g.MeasureString("A", Gr.Picture.Viewport.Font).Height)
                                End If
                                If reactionType = Graphic.FemReactionController.ReactionType.Vz And y = 2 Then
                                    ' Schreibe Label
                                    g.DrawString($"max Vz - {My.Resources.PagePrintingResultsRes.MaxShearForces} - [{locAppMeasureUnit.LineloadUnit.Symbol}]", Gr.Picture.Viewport.Font, Brushes.Black, grafic.X, grafic.Y + grafic.Height - g.MeasureString("A", Gr.Picture.Viewport.Font).Height)
                                End If

                            Next
                        Next
                        Gr.Dispose()
                        Gr = Nothing

                    End If
                    ' As in the load graphic, the pictures are placed by absolute coordinates and
                    ' only one row is advanced.
                    .OutTextRow(g, "")
                End With
        End Select
    End Sub

    ''' <summary>
    ''' Draws the element system over the whole client area. It is used for every case except
    ''' Case1_1 and Case1_3.
    ''' </summary>
    Private Sub DrawSystemGraphic(ByVal g As System.Drawing.Graphics, ByVal Page As Integer)
        If Not _Pos.Geometry.GeometryCase = "Case1_1" And Not _Pos.Geometry.GeometryCase = "Case1_3" Then
            With _PageFrame

                ' A new page is started unless this is the first row of page 1, so the system
                ' graphic never shares a page with earlier content.
                If Not (Page = 1 And .Row = 1) Then
                    .NewPage()
                End If

                If .Page = .PageOfRow(.Row) Then
                    Dim left As Single = .ClientBound.Left + 5
                    Dim top As Single = .ClientBound.Top + 5

                    Dim IOP As Contract.IOptionsPrinting = Project.StaticServiceLocator.GetService(Of Contract.IOptionsService)().OptionsPrinting

                    Dim Gr As Graphic.GeoGraphic
                    Gr = New Graphic.GeoGraphic(ServiceContainer.GetService(Of Graphic.GraphicService)().GetNewGraphicContainer())

                    Gr.Picture.Viewport.OptimizedForFax = _PrintOptions.OptimizedForFax
                    Gr.Picture.Viewport.SetMargin(1, 1)
                    Gr.Picture.Viewport.Font = New Font(IOP.FontFamily.Value, IOP.FontSize.Value)

                    Gr.Picture.BackColor = Color.White

                    Gr.InitPrinting("Elements")

                    ' The viewport spans the client area with 5 units inset on each side.
                    Gr.Picture.Viewport.Size(left, top, .ClientBound.Width - 10, .ClientBound.Height - 10, False)
                    Gr.Picture.Viewport.ColorBlackWhite = _PrintOptions.ColorBlackWhite

                    ' In portrait page settings the picture is given Drive with the origin and 90
                    ' before it is reset and printed.
                    If Not _Printer.PrintDocument.DefaultPageSettings.Landscape Then
                        Gr.Picture.Drive(New SellaVia.ViewGraphic.vp_Point(0, 0), 90)
                    End If

                    Gr.Picture.Reset()
                    Gr.Picture.Print(g)

                    Gr.Dispose()
                    Gr = Nothing

                End If

            End With
        End If
    End Sub

    ''' <summary>
    ''' draws fem graphics
    ''' </summary>
    ''' <param name="g">Graphics g</param>
    ''' <param name="page">current page number</param>
    Private Sub DrawFemGraphics(ByVal g As System.Drawing.Graphics, ByVal page As Integer)
        ' Builds the FEM pictures with FemGraphicFactory from the options, the position, the
        ' element selection and the printing font. Each picture is followed by its header, legend
        ' and hints, and a page break is inserted when the picture and its legend rows would not
        ' fit.
        Dim pageFrame = _PageFrame
        Dim hitselection As Contract.IHitSelection = Project.StaticServiceLocator.GetService(Of Contract.IHitSelection)()
        Dim optionsPrinting As Contract.IOptionsPrinting = Project.StaticServiceLocator.GetService(Of Contract.IOptionsService)().OptionsPrinting
        Dim printingFont = New Font(optionsPrinting.FontFamily.Value, optionsPrinting.FontSize.Value)

        ' The factory creates the viewport parameters from the print options and font. The
        ' pictures are then created for the current position and element selection.
        Dim factory = New FemGraphicFactory(ServiceContainer)
        Dim viewParam = factory.CreateViewportParameters(_PrintOptions, printingFont)
        Dim graphics = factory.CreateGraphics(_Pos, hitselection, viewParam)

        ' Each picture is disposed by the Using block after printing.
        For Each grafic In graphics
            Using grafic
                pageFrame.OutTextRow(False)
                pageFrame.OutTextRow(False)
                pageFrame.OutTextRowf(g, grafic.Header)

                ' Reset is called before Bounds is read, so the aspect ratio below uses the bounds
                ' after the reset.
                CType(grafic, SellaVia.ViewGraphic.vp_PartPicture).Reset()

                Dim bounds As RectangleF = CType(grafic, SellaVia.ViewGraphic.vp_PartPicture).Bounds
                ' factor is height over width. A picture 500 wide and 100 high gives 0.2.
                Dim factor = bounds.Height / bounds.Width

                ' Wide pictures, more than five times as wide as high, get the extra OutTextRow(2)
                ' call. For example, 500 × 80 gives 6.25.
                If (1 / factor) > 5 Then
                    pageFrame.OutTextRow(2)
                End If

                ' The box spans the client width minus 10 and keeps the picture's aspect ratio,
                ' with a minimum height of 10.
                Dim b = New RectangleF(pageFrame.ClientBound.Left + 5, pageFrame.Current.Y + 0, pageFrame.ClientBound.Width - 10, Math.Max(factor * (pageFrame.ClientBound.Width - 10), 10))

                ' Remaining space is the rows left to the page end times the row height.
                Dim delta As Single = pageFrame.RowDistanceToPageEnd() * pageFrame.HeightRow
                Dim legendCount As Single = grafic.Legend.Count

                ' A break is needed when the picture plus one row per legend entry exceeds the
                ' remaining space. For example, 100 − 80 − 4 × 5 = 0 still fits, but with five
                ' legend rows −5 forces a new page.
                If delta - b.Height - pageFrame.HeightRow * legendCount < 0 Then
                    pageFrame.NewPage()
                    b.Y = pageFrame.Current.Y + 0
                End If

                ' Bounds are set after a possible page break, so the picture uses the updated Y.
                grafic.SetBounds(b, False)

                ' Printing happens only on the page being rendered. The row cursor below advances
                ' in every pass.
                If pageFrame.Page = pageFrame.PageOfRow(pageFrame.Row) Then
                    grafic.Print(g)
                End If
                ' The cursor moves to one row below the picture.
                pageFrame.SetRowAtCurrentY(pageFrame.Current.Y + b.Height + pageFrame.HeightRow)

                pageFrame.OutTextRow(False)

            End Using

            'DrawLegend
            For Each item In grafic.Legend
                ' Each legend entry shows a circled position number, then its marking at tab 10.
                pageFrame.OutTextRow(g, " ", False)
                DrawCircledString(g, item.Position)
                pageFrame.OutTextRowf(g, $"</tab[{10}]/>{item.Marking}")

            Next

            ' The null-conditional check leaves out hints when the picture has none or the list is
            ' empty.
            If grafic?.Hints IsNot Nothing AndAlso grafic.Hints.Count > 0 Then
                pageFrame.OutTextRow(False)
                For Each hint In grafic.Hints
                    pageFrame.OutTextMultiRowf(g, hint)
                Next
            End If

        Next
        ' One blank row separates the FEM section from what follows.
        pageFrame.OutTextRow(False)

    End Sub

    ''' <summary>
    ''' Formats a value and puts bars around it when negative. The minus sign stays inside, so
    ''' −3.456 with "0.00" becomes "|-3.46|" and 2.5 becomes "2.50".
    ''' </summary>
    Private Function GetAbsText(ByVal value As Double, Optional ByVal format As String = "0.00") As String
        Dim valueAsString = value.ToString(format)
        If value < 0 Then
            Return $"|{valueAsString}|"
        Else
            Return valueAsString
        End If
    End Function

    ''' <summary>
    ''' Maps the geometry case key to its short printed title. Unknown keys give an empty string, so
    ''' the heading shows only the case label.
    ''' </summary>
    Private Function GetCaseString(ByVal geometryCase As String) As String
        Select Case geometryCase

            Case "Case1_1"
                Return "C1.1"
            Case "Case1_2"
                Return "C1.2"
            ' Case1_3 is printed as S1, not following the C pattern.
            Case "Case1_3"
                Return "S1"
            Case "Case2"
                Return "C2"
            Case "Case3"
                Return "C3"
            Case "Case4"
                Return "C4"
            Case "Case5"
                Return "C5"
            Case "Case6"
                Return "C6"
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Case1_x cases have no description. Every other key, including unknown ones, gets the
    ''' built-in-situation text, which DrawInput formats with the slab unit symbol.
    ''' </summary>
    Private Function GetCaseDescription(ByVal geometryCase As String) As String
        Select Case geometryCase

            Case "Case1_1", "Case1_2", "Case1_3"
                Return String.Empty
            Case Else
                Return My.Resources.PagePrintingResultsRes.BuiltInSituation
        End Select
    End Function

End Class
