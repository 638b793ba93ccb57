' Shows one bearing's result values along its length. A track bar and a numeric box pick a
' location, and the value there is read from the shared FemBearingValue instance, shown in a label
' and marked in the drawing. Display must fill that shared instance before ShowDialog raises Load,
' because Load reads the bearing number, length and extremes from it. Load attaches the form as
' mouse-over and mouse-click observer of the viewport, and FormClosing detaches it. The context
' menu runs zoom, DXF, GIF, clipboard, print preview and distance-measure actions on the same
' picture.
Imports SellaVia.ViewGraphic

Public Class frmBearingValue
    Implements IMouseOverObserver
    Implements IMouseClickObserver

    ''' <summary>
    ''' Shared instance from GetInstance; Display sets its bearing, reaction, selection and case
    ''' before the form loads.
    ''' </summary>
    Private BearingValue As FemBearingValue
    Private FEBearing As FemBearing
    Private _Graphic As BearingPicture
    ''' <summary>
    ''' Off-screen drawing surface sized to the primary monitor's maximized window, created in Load
    ''' and disposed when the form closes.
    ''' </summary>
    Private _BkBitmap As Bitmap
    Private PrintDocument1 As Printing.PrintDocument
    ''' <summary>
    ''' Its PrintDocument is only swapped for this form's document while the scale dialog is open.
    ''' </summary>
    Private _Printer As Print_PHYSICAL

    Private Sub frmBearingValue_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If _BkBitmap IsNot Nothing Then
            _BkBitmap.Dispose()
        End If
        ' Detaching stops the viewport from calling MouseOverChanged and MouseClick on a closed
        ' form.
        CType(_Graphic.Picture.Viewport, IMouseOverHandler).Detach(Me)
        CType(_Graphic.Picture.Viewport, IMouseClickHandler).Detach(Me)
    End Sub

    Public Sub New()

        BearingValue = FemBearingValue.GetInstance
        _Graphic = New BearingPicture
        _Printer = New Print_PHYSICAL

        InitializeComponent()

    End Sub

    Private Sub frmBearingValue_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        xNumericUpDown.Minimum = 0
        ' A negative bearing number skips all graphic and print setup, but the observers below are
        ' still attached.
        If BearingValue.BearingNr >= 0 Then
            FEBearing = FemBearingList.GetInstance.Bearing(BearingValue.BearingNr)
            xNumericUpDown.Maximum = FEBearing.l
            xNumericUpDown.Increment = 0.01D
            ' The track bar counts hundredths of the bearing length, so a length of 12.5 gives a
            ' maximum of 1250 ticks, and each tick equals the numeric box's 0.01 step.
            xTrackBar.Maximum = xNumericUpDown.Maximum * 100D

            'reserviert die Grafik
            _BkBitmap = New Bitmap(SystemInformation.PrimaryMonitorMaximizedWindowSize.Width, SystemInformation.PrimaryMonitorMaximizedWindowSize.Height)

            'Graphic Grundeinstellungen
            _Graphic.Picture.Viewport.SetPictureControls(PictureBox1, _BkBitmap)
            _Graphic.Picture.Viewport.SetMargin(20.0F, 20.0F)
            _Graphic.Picture.Viewport.TextPortrayal = vp_Viewport.eTextPortrayal.AllwaysHorizontal
            _Graphic.Picture.Viewport.Size(0.0F, 0.0F, PictureBox1.Width, PictureBox1.Height, False)

            _Graphic.Picture.Viewport.Font = New Font("Arial", 7)
            ' Largest absolute extreme, so with MinValue -30 and MaxValue 20 the graphic scales to
            ' 30.
            _Graphic.Bearing.MaxValue = System.Math.Max(System.Math.Abs(BearingValue.MaxValue), System.Math.Abs(BearingValue.MinValue))

            ''graphische Elemente definieren
            _Graphic.Bearing.Init(FEBearing)

            'spezielle Grundeinstellungen - Finite-Element-Welt
            _Graphic.Picture.Viewport.ZoomAll()
            MinValueLabel.Text = BearingValue.MinValue.ToString("0.###")
            MaxValueLabel.Text = BearingValue.MaxValue.ToString("0.###")

            PrintDocument1 = New Printing.PrintDocument
            AddHandler PrintDocument1.PrintPage, AddressOf PrintDocument1_PrintPage
            ' Shows the value at the starting location 0 once the graphic is ready.
            GetValue()
        End If

        With _Graphic.Picture.Viewport
            CType(.Self, IMouseOverHandler).Attach(Me)
        End With
        CType(_Graphic.Picture.Viewport, IMouseClickHandler).Attach(Me)

        AddHandler _Graphic.Picture.MeasureDistance.Stoped, AddressOf MeasureDistance_Stoped

    End Sub

    Public Sub Display(ByVal bearingNr As Integer, ByVal reaction As String, ByVal selection As FemBearingValue.SelectionType, ByVal caseNr As Integer, ByVal exType As FemCombinationValues.ValueType)
        ' Has to run before ShowDialog, because ShowDialog raises Load, which reads this state.
        BearingValue.Init(bearingNr, reaction, selection, caseNr, exType)

        ShowDialog()
    End Sub

    Private Sub GetValue()
        Dim Location As Double = Me.xNumericUpDown.Value
        ' The value is read at the location in bearing length units, shown with up to seven
        ' decimals and marked in the graphic before the repaint.
        Dim Value As Double = BearingValue.Value(Location)
        Me.ValueLabel.Text = Value.ToString("0.#######")
        _Graphic.Bearing.SetIntermediateValue(Location, Value)
        _Graphic.Bearing.Viewport.Refresh()
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

    Private Sub xTrackBar_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles xTrackBar.Scroll
        ' Converts ticks back to a location, so 347 becomes 3.47, clamped to the box's range.
        ' Setting the box raises ValueChanged only when the value changes, and that handler then
        ' calls GetValue.
        xNumericUpDown.Value = System.Math.Max(xNumericUpDown.Minimum, System.Math.Min(CDec(xTrackBar.Value / 100), xNumericUpDown.Maximum))
    End Sub

    Private Sub xNumericUpDown_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xNumericUpDown.ValueChanged
        ' Keeps the track bar in step when the value is typed. Both input paths end in GetValue.
        xTrackBar.Value = xNumericUpDown.Value * 100D
        GetValue()
    End Sub

    Private Sub ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZoomToolStripMenuItem.Click, ZoomAllToolStripMenuItem.Click, ZoomPlusToolStripMenuItem.Click, ZoomMinusToolStripMenuItem.Click, DXFToolStripMenuItem.Click, CopyToolStripMenuItem.Click, PrintToolStripMenuItem.Click, MeasureDistanceToolStripMenuItem.Click, SaveToolStripMenuItem.Click

        If sender Is ZoomToolStripMenuItem Then
            _Graphic.Picture.Viewport.ZoomWindow = True
        ElseIf sender Is ZoomAllToolStripMenuItem Then
            _Graphic.Picture.Viewport.ZoomAll()
        ElseIf sender Is ZoomPlusToolStripMenuItem Then
            _Graphic.Picture.Viewport.ZoomPlus()
        ElseIf sender Is ZoomMinusToolStripMenuItem Then
            _Graphic.Picture.Viewport.ZoomMinus()

        ElseIf sender Is CopyToolStripMenuItem Then
            _Graphic.Picture.CopyToClipboard()
        ElseIf sender Is DXFToolStripMenuItem Then
            Dim SaveDialog As New SaveFileDialog
            SaveDialog.Filter = "DXF-Format (*.DXF)|*.DXF"
            SaveDialog.FileName = ""

            If SaveDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                _Graphic.Picture.DXF(SaveDialog.FileName)
            End If
        ElseIf sender Is PrintToolStripMenuItem Then 'https://msdn.microsoft.com/de-de/library/47s1y81y.aspx
            ' The scale or print steps may change the black-and-white setting and TopMost. Both
            ' are saved here and restored after the preview closes. TopMost is cleared so the
            ' preview window is not kept behind this form.
            Dim BackupBlackWhite As Boolean = _Graphic.Picture.Viewport.ColorBlackWhite
            Dim BackupTopMost As Boolean = Me.TopMost
            Me.TopMost = False
            Using PrintPreviewDialog1 As New PrintPreviewDialog
                PrintPreviewDialog1.Document = PrintDocument1
                ' The preview opens only if the scale dialog returns OK.
                If Show_ScaleWindow() Then
                    PrintPreviewDialog1.ShowDialog()
                End If
            End Using
            Me.TopMost = BackupTopMost
            _Graphic.Picture.Viewport.ColorBlackWhite = BackupBlackWhite
        ElseIf sender Is SaveToolStripMenuItem Then
            Dim SaveDialog As New SaveFileDialog
            SaveDialog.Filter = "GIF-(Graphics Interchange Format) (*.gif)|*.gif"
            SaveDialog.FileName = ""

            If SaveDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                _Graphic.Picture.Save(SaveDialog.FileName, Imaging.ImageFormat.Gif)
            End If
        ElseIf sender Is MeasureDistanceToolStripMenuItem Then
            _Graphic.Picture.MeasureDistance.Start()
        End If

    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Draws the picture through the shared printer object. HasMorePages is never set, so one
        ' page is printed.
        _Graphic.Picture.Print(_Printer, e.Graphics)
    End Sub

    Private Function Show_ScaleWindow() As Boolean
        Dim ScaleWindow As New frmPrintScale
        Dim Result As Boolean
        Dim BackupDocument As Printing.PrintDocument = _Printer.PrintDocument
        ' The scale dialog works on this form's document. The printer's former document is put
        ' back afterwards, whatever the result.
        _Printer.PrintDocument = PrintDocument1
        Result = ScaleWindow.Display(_Graphic.Picture, _Printer) = System.Windows.Forms.DialogResult.OK
        ScaleWindow.Dispose()
        _Printer.PrintDocument = BackupDocument
        Return Result
    End Function

    Public Sub MouseClick(ByVal sender As Object, ByVal e As SellaVia.ViewGraphic.MouseClickEventArgs) Implements IMouseClickObserver.MouseClick
        ' Shows the clicked graphic object's Tag in the property grid.
        Me.PropertyGrid1.SelectedObject = e.MouseOverObject.Tag
    End Sub

    Public Sub MouseOverChanged(ByVal sender As Object, ByVal e As SellaVia.ViewGraphic.MouseOverEventArgs) Implements IMouseOverObserver.MouseOverChanged
        If e.MouseOverObject Is Nothing Then
            ToolTip1.SetToolTip(PictureBox1, Nothing)
        Else
            ' The tooltip is set only when the Tag is a PropertyInfo. It lists relative and
            ' absolute coordinates and the value on three lines.
            Dim property1 As PropertyInfo = CType(e.MouseOverObject.Tag, PropertyInfo)
            If Not property1 Is Nothing Then
                ToolTip1.SetToolTip(PictureBox1, String.Format("relative : x = {0}; y = {1} {2}absolute : x = {3}; y = {4} {2}value = {5}", property1.relPoint.X, property1.relPoint.Y, vbNewLine, property1.absPoint.X, property1.absPoint.Y, property1.Value))
            End If
        End If
    End Sub

    Private Sub MeasureDistance_Stoped(ByVal sender As Object, ByVal e As System.EventArgs)
        ' A result is reported only when a start point was set.
        If Not _Graphic.Picture.MeasureDistance.StartPoint Is Nothing Then
            Dim dx As Double = _Graphic.Picture.MeasureDistance.EndPoint.X - _Graphic.Picture.MeasureDistance.StartPoint.X
            Dim dy As Double = _Graphic.Picture.MeasureDistance.EndPoint.Y - _Graphic.Picture.MeasureDistance.StartPoint.Y
            ' Atan2 gives the direction of the measured line from the x axis, from -180 to 180
            ' degrees. For dx = 3 and dy = 4 this gives about 53.13°.
            Dim angle As Double = System.Math.Atan2(dy, dx) * 180 / System.Math.PI
            MessageBox.Show(String.Format("The distance is {1:0.0####} m.{0}{0}dx = {2:0.0####} m; dy = {3:0.0####} m; angle = {4:0.0####}°", vbNewLine, _Graphic.Picture.MeasureDistance.Distance, dx, dy, angle), "Distance", MessageBoxButtons.OK)
        End If
    End Sub

End Class
