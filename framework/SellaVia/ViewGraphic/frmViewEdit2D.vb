Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms

Namespace ViewGraphic

    ''' <summary>
    ''' The 2D view window: a picture box showing Picture through its viewport, a tool strip
    ''' with zoom, print, DXF and copy, a status strip, and editing of IEditable objects through
    ''' EditController on a left click.
    ''' </summary>
    Public Class frmViewEdit2D
        Inherits Form

        ''' <summary>
        ''' Declared WithEvents so the Handles clauses below attach; Protected Friend so
        ''' frmViewEdit3D can add its strips to ToolStripContainer1.
        ''' </summary>
        Protected Friend WithEvents ToolStripContainer1 As ToolStripContainer
        Protected Friend WithEvents ViewBox As PictureBox
        Protected Friend WithEvents MainToolStrip As ToolStrip
        Protected Friend WithEvents ZoomAllToolStripButton As ToolStripButton
        Protected Friend WithEvents ZoomPlusToolStripButton As ToolStripButton
        Protected Friend WithEvents ZoomMinusToolStripButton As ToolStripButton
        Protected Friend WithEvents ZoomWindowToolStripButton As ToolStripButton
        Protected Friend WithEvents PrintToolStripButton As ToolStripButton
        Protected Friend WithEvents DXFToolStripButton As ToolStripButton
        Protected Friend WithEvents CopyToolStripButton As ToolStripButton
        Protected Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
        Protected Friend WithEvents TopMostToolStripButton As ToolStripButton
        Protected Friend WithEvents StatusStrip1 As StatusStrip
        Protected Friend WithEvents ToolStripStatusLabel1 As ToolStripStatusLabel

        Private mPicture As vp_Picture

        Public Sub New()
            ' Texts are looked up in this form's resources under "<button name>.Text" and "<button
            ' name>.ToolTipText", so each Name must match its resource keys.
            Dim resources As New System.ComponentModel.ComponentResourceManager(GetType(frmViewEdit2D))
            ToolStripContainer1 = New ToolStripContainer()
            ViewBox = New PictureBox()
            MainToolStrip = New ToolStrip()
            ZoomAllToolStripButton = New ToolStripButton()
            ZoomPlusToolStripButton = New ToolStripButton()
            ZoomMinusToolStripButton = New ToolStripButton()
            ZoomWindowToolStripButton = New ToolStripButton()
            PrintToolStripButton = New ToolStripButton()
            DXFToolStripButton = New ToolStripButton()
            CopyToolStripButton = New ToolStripButton()
            ToolStripSeparator3 = New ToolStripSeparator()
            TopMostToolStripButton = New ToolStripButton()
            StatusStrip1 = New StatusStrip()
            ToolStripStatusLabel1 = New ToolStripStatusLabel()

            For Each b In {ZoomAllToolStripButton, ZoomPlusToolStripButton, ZoomMinusToolStripButton, ZoomWindowToolStripButton,
                           PrintToolStripButton, DXFToolStripButton, CopyToolStripButton, TopMostToolStripButton}
                ' The name is set before the texts because their resource keys are built from it.
                b.Name = GetButtonName(b)
                b.Text = resources.GetString(b.Name & ".Text")
                b.ToolTipText = resources.GetString(b.Name & ".ToolTipText")
                b.DisplayStyle = ToolStripItemDisplayStyle.Text
            Next
            ' With CheckOnClick each click toggles Checked, raising CheckedChanged, which
            ' TopMostToolStripButton_CheckedChanged turns into the window's TopMost.
            TopMostToolStripButton.CheckOnClick = True
            ToolStripSeparator3.Name = "ToolStripSeparator3"
            MainToolStrip.Name = "MainToolStrip"
            MainToolStrip.Dock = DockStyle.None
            ' The items are added in toolbar order, with the separator before the top-most toggle.
            MainToolStrip.Items.AddRange(New ToolStripItem() {ZoomAllToolStripButton, ZoomPlusToolStripButton, ZoomMinusToolStripButton,
                                         ZoomWindowToolStripButton, PrintToolStripButton, DXFToolStripButton, CopyToolStripButton,
                                         ToolStripSeparator3, TopMostToolStripButton})
            StatusStrip1.Name = "StatusStrip1"
            StatusStrip1.Dock = DockStyle.None
            StatusStrip1.Items.Add(ToolStripStatusLabel1)
            ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
            ViewBox.Name = "ViewBox"
            ViewBox.Dock = DockStyle.Fill
            ViewBox.BackColor = Color.White
            ToolStripContainer1.Name = "ToolStripContainer1"
            ToolStripContainer1.Dock = DockStyle.Fill
            ' ViewBox fills the content panel, the main strip sits in the top panel and the status
            ' strip in the bottom one; frmViewEdit3D adds its strips to the same top panel.
            ToolStripContainer1.ContentPanel.Controls.Add(ViewBox)
            ToolStripContainer1.TopToolStripPanel.Controls.Add(MainToolStrip)
            ToolStripContainer1.BottomToolStripPanel.Controls.Add(StatusStrip1)
            Controls.Add(ToolStripContainer1)
            ClientSize = New Size(800, 600)
            Text = resources.GetString("$this.Text")
        End Sub

        ''' <summary>The designer name of a button field.</summary>
        Private Function GetButtonName(b As ToolStripButton) As String
            ' Buttons are matched by reference. Any button that is not one of the seven listed
            ' falls through to "TopMostToolStripButton" and would get that button's texts, so a
            ' new button in the constructor loop needs its own line here.
            If b Is ZoomAllToolStripButton Then Return "ZoomAllToolStripButton"
            If b Is ZoomPlusToolStripButton Then Return "ZoomPlusToolStripButton"
            If b Is ZoomMinusToolStripButton Then Return "ZoomMinusToolStripButton"
            If b Is ZoomWindowToolStripButton Then Return "ZoomWindowToolStripButton"
            If b Is PrintToolStripButton Then Return "PrintToolStripButton"
            If b Is DXFToolStripButton Then Return "DXFToolStripButton"
            If b Is CopyToolStripButton Then Return "CopyToolStripButton"
            Return "TopMostToolStripButton"
        End Function

        ''' <summary>The picture shown; its viewport draws into ViewBox.</summary>
        Public Property Picture As vp_Picture
            Get
                Return mPicture
            End Get
            Set(value As vp_Picture)
                mPicture = value
                ' Assigning Nothing only clears the field; ViewBox keeps the viewport link and the
                ' context menu of the previous picture.
                If mPicture Is Nothing Then Exit Property
                ' The new picture's viewport is bound to ViewBox before FitView, which sizes that
                ' viewport to the box.
                mPicture.Viewport.SetPictureControls(ViewBox, Nothing)
                ' Each picture gets a fresh menu from its own provider.
                ViewBox.ContextMenuStrip = mPicture.ContextMenuProvider.CreateMenu()
                FitView()
            End Set
        End Property

        Public Property Printer As Print_PHYSICAL
        Public Property EditController As IEditController
        ''' <summary>When set, the view takes the focus as soon as the mouse enters it.</summary>
        Public Property AutoFocus As Boolean = True

        ''' <summary>The file name offered when saving the picture.</summary>
        Protected Overridable Function GetFileName() As String
            Return "Picture"
        End Function

        Private Sub FitView()
            If mPicture Is Nothing Then Exit Sub
            ' The viewport takes the whole client area of ViewBox from (0, 0), and ZoomAll then
            ' fits the picture into it.
            mPicture.Viewport.Size(0, 0, ViewBox.ClientSize.Width, ViewBox.ClientSize.Height, False)
            mPicture.Viewport.ZoomAll()
        End Sub

        ''' <summary>
        ''' Every resize fits the whole picture again, so a zoom the user set is lost when the
        ''' window changes size.
        ''' </summary>
        Private Sub ViewBox_Resize(sender As Object, e As EventArgs) Handles ViewBox.Resize
            FitView()
        End Sub

        Private Sub ViewBox_MouseEnter(sender As Object, e As EventArgs) Handles ViewBox.MouseEnter
            ' Taking the focus here lets keyboard input reach the view without a click first.
            If AutoFocus Then ViewBox.Focus()
        End Sub

        ''' <summary>A left click on an editable object asks for its new value through EditController.</summary>
        Private Sub ViewBox_MouseUp(sender As Object, e As MouseEventArgs) Handles ViewBox.MouseUp
            ' Only a left button release goes on. While the viewport is in zoom-window mode the
            ' release belongs to that zoom, so no edit opens.
            If e.Button <> MouseButtons.Left OrElse EditController Is Nothing OrElse mPicture Is Nothing OrElse mPicture.Viewport.ZoomWindow Then Exit Sub
            ' CurrentMouseOver is whatever the viewport last found under the mouse; objects that
            ' are not IEditable, or whose allowEdit is off, are ignored.
            Dim editable = TryCast(mPicture.Viewport.CurrentMouseOver, IEditable)
            If editable Is Nothing OrElse Not editable.allowEdit Then Exit Sub
            ' Init must come first: caption, value and unit are read for the object given here.
            EditController.Init(editable.ID, editable.Tag)
            Dim unit = EditController.GetUnitSymbol()
            ' For example, caption "Length" with unit "mm" gives "Length [mm]"; an empty or
            ' missing unit leaves just "Length".
            Dim caption = EditController.GetCaption() & If(String.IsNullOrEmpty(unit), "", " [" & unit & "]")
            Dim value = Microsoft.VisualBasic.Interaction.InputBox(caption, Text, EditController.GetValue())
            ' InputBox returns an empty string on Cancel, so cancelling, and also confirming an
            ' empty box, leaves the value untouched.
            If String.IsNullOrEmpty(value) Then Exit Sub
            ' A refused value (SetValue returns False) and a value accepted with HasError set both
            ' show the controller's Message. The view is not redrawn here.
            If Not EditController.SetValue(value) OrElse EditController.HasError Then
                MessageBox.Show(Me, EditController.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Sub

        Private Sub MainToolStrip_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles MainToolStrip.ItemClicked
            ' No picture means no viewport, so every button does nothing until Picture is set.
            If mPicture Is Nothing Then Exit Sub
            Dim vp = mPicture.Viewport
            If e.ClickedItem Is ZoomAllToolStripButton Then
                vp.ZoomAll()
            ElseIf e.ClickedItem Is ZoomPlusToolStripButton Then
                vp.ZoomPlus()
            ElseIf e.ClickedItem Is ZoomMinusToolStripButton Then
                vp.ZoomMinus()
            ElseIf e.ClickedItem Is ZoomWindowToolStripButton Then
                ' This only switches the viewport into zoom-window mode; while it is on,
                ' ViewBox_MouseUp opens no edits.
                vp.ZoomWindow = True
            ElseIf e.ClickedItem Is CopyToolStripButton Then
                mPicture.CopyToClipboard()
            ElseIf e.ClickedItem Is DXFToolStripButton Then
                Using dlg As New SaveFileDialog()
                    dlg.Filter = "DXF-Format (*.DXF)|*.DXF"
                    ' GetFileName is overridable, so derived windows can offer their own name; the
                    ' file is written only on OK.
                    dlg.FileName = GetFileName()
                    If dlg.ShowDialog(Me) = DialogResult.OK Then mPicture.DXF(dlg.FileName)
                End Using
            ElseIf e.ClickedItem Is PrintToolStripButton Then
                PrintPicture()
            End If
        End Sub

        Private Sub TopMostToolStripButton_CheckedChanged(sender As Object, e As EventArgs) Handles TopMostToolStripButton.CheckedChanged
            TopMost = TopMostToolStripButton.Checked
        End Sub

        ''' <summary>Asks for the scale, then shows the print preview of the picture at that scale.</summary>
        Private Sub PrintPicture()
            ' The printer is created on first use and kept in the property, so the scale and
            ' margins chosen carry over to later prints.
            If Printer Is Nothing Then Printer = New Print_PHYSICAL
            Using scaleWindow As New frmPrintScale
                ' Cancelling the scale window returns before any handler is attached, so nothing
                ' is left to remove.
                If scaleWindow.Display(mPicture, Printer) <> DialogResult.OK Then Exit Sub
            End Using
            ' Kept in a variable so the very same delegate can be removed afterwards. Each page is
            ' drawn by the picture at the printer's scale into the page's Graphics.
            Dim handler As PrintPageEventHandler = Sub(s, pe) mPicture.Print(Printer, pe.Graphics)
            AddHandler Printer.PrintDocument.PrintPage, handler
            Try
                Printer.PrintDocument.DocumentName = GetFileName()
                Using preview As New PrintPreviewDialog
                    preview.Document = Printer.PrintDocument
                    preview.ShowDialog(Me)
                End Using
            Finally
                ' Removed in Finally, even if the preview throws; otherwise every later print
                ' would add another handler and draw the picture once more per page.
                RemoveHandler Printer.PrintDocument.PrintPage, handler
                ' The on-screen viewport is sized and zoomed to all again after the preview,
                ' whatever state printing left it in.
                FitView()
            End Try
        End Sub
    End Class

    ''' <summary>The 3D view window: the 2D window plus tool strips to choose a model view and to turn the model.</summary>
    Public Class frmViewEdit3D
        Inherits frmViewEdit2D

        ''' <summary>
        ''' WithEvents again, so the Handles clauses below attach to these two strips and their
        ''' buttons.
        ''' </summary>
        Protected Friend WithEvents ModeltoolStrip As ToolStrip
        Protected Friend WithEvents TopViewToolStripButton As ToolStripButton
        Protected Friend WithEvents IsoViewToolStripButton As ToolStripButton
        Protected Friend WithEvents MoveDriveToolStrip As ToolStrip
        Protected Friend WithEvents RotXPlusToolStripButton As ToolStripButton
        Protected Friend WithEvents RotXMinusToolStripButton As ToolStripButton
        Protected Friend WithEvents RotZPlusToolStripButton As ToolStripButton
        Protected Friend WithEvents RotZMinusToolStripButton As ToolStripButton

        Public Sub New()
            ' Resources of frmViewEdit3D itself; the base constructor has already built and filled
            ' the 2D part.
            Dim resources As New System.ComponentModel.ComponentResourceManager(GetType(frmViewEdit3D))
            ModeltoolStrip = New ToolStrip() With {.Name = "ModeltoolStrip", .Dock = DockStyle.None}
            MoveDriveToolStrip = New ToolStrip() With {.Name = "MoveDriveToolStrip", .Dock = DockStyle.None}
            TopViewToolStripButton = NewButton("TopViewToolStripButton", resources)
            IsoViewToolStripButton = NewButton("IsoViewToolStripButton", resources)
            RotXPlusToolStripButton = NewButton("RotXPlusToolStripButton", resources)
            RotXMinusToolStripButton = NewButton("RotXMinusToolStripButton", resources)
            RotZPlusToolStripButton = NewButton("RotZPlusToolStripButton", resources)
            RotZMinusToolStripButton = NewButton("RotZMinusToolStripButton", resources)
            ModeltoolStrip.Items.AddRange(New ToolStripItem() {TopViewToolStripButton, IsoViewToolStripButton})
            MoveDriveToolStrip.Items.AddRange(New ToolStripItem() {RotXPlusToolStripButton, RotXMinusToolStripButton, RotZPlusToolStripButton, RotZMinusToolStripButton})
            ' Added after the base's MainToolStrip, so the two model strips follow it in the top
            ' panel.
            ToolStripContainer1.TopToolStripPanel.Controls.Add(ModeltoolStrip)
            ToolStripContainer1.TopToolStripPanel.Controls.Add(MoveDriveToolStrip)
        End Sub

        ''' <summary>
        ''' Gives each button the same settings as the base constructor's loop: name, texts from
        ''' "&lt;name&gt;.Text" and "&lt;name&gt;.ToolTipText", and text-only display.
        ''' </summary>
        Private Shared Function NewButton(name As String, resources As System.ComponentModel.ComponentResourceManager) As ToolStripButton
            Return New ToolStripButton() With {.Name = name, .Text = resources.GetString(name & ".Text"),
                .ToolTipText = resources.GetString(name & ".ToolTipText"), .DisplayStyle = ToolStripItemDisplayStyle.Text}
        End Function

        Private ReadOnly Property Rotation As vp_Rotation3D
            Get
                ' Nothing when no picture is set or its viewport is not a vp_Viewport3D; Turn then
                ' does nothing, so the 3D buttons are inert on a 2D picture.
                Dim vp = TryCast(Picture?.Viewport, vp_Viewport3D)
                Return vp?.Rot3D
            End Get
        End Property

        Private Sub Turn(action As Action(Of vp_Rotation3D))
            Dim r = Rotation
            If r Is Nothing Then Exit Sub
            action(r)
            ' After each change the model is zoomed to fit again, so the turned model stays fully
            ' in view.
            Picture.Viewport.ZoomAll()
        End Sub

        Private Sub ModeltoolStrip_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ModeltoolStrip.ItemClicked
            If e.ClickedItem Is TopViewToolStripButton Then
                ' The top view is the rotation reset to its start state.
                Turn(Sub(r) r.ResetRotation())
            ElseIf e.ClickedItem Is IsoViewToolStripButton Then
                Turn(Sub(r)
                         ' Starting from the reset state, the iso view turns by -60 about X and
                         ' then by 40 about Z, whatever rotation was set before.
                         r.ResetRotation()
                         r.RotX(-60)
                         r.RotZ(40)
                     End Sub)
            End If
        End Sub

        Private Sub MoveDriveToolStrip_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles MoveDriveToolStrip.ItemClicked
            If e.ClickedItem Is RotXPlusToolStripButton Then
                ' Each click turns the current rotation by a step of 15 about the named axis, plus
                ' or minus, building on earlier turns.
                Turn(Sub(r) r.RotX(15))
            ElseIf e.ClickedItem Is RotXMinusToolStripButton Then
                Turn(Sub(r) r.RotX(-15))
            ElseIf e.ClickedItem Is RotZPlusToolStripButton Then
                Turn(Sub(r) r.RotZ(15))
            ElseIf e.ClickedItem Is RotZMinusToolStripButton Then
                Turn(Sub(r) r.RotZ(-15))
            End If
        End Sub
    End Class

    ''' <summary>Asks for the print scale 1 : n before a picture is printed at a physical scale.</summary>
    Public Class frmPrintScale
        Inherits Form

        ''' <summary>
        ''' Whole numbers from 1 to 100000 only; Display clamps the printer's scale into this range
        ''' before assigning it.
        ''' </summary>
        Private ReadOnly mScale As New NumericUpDown() With {.Minimum = 1, .Maximum = 100000, .DecimalPlaces = 0, .Left = 60, .Top = 12, .Width = 100}
        Private ReadOnly mInfo As New Label() With {.Left = 12, .Top = 44, .Width = 260, .Height = 36}

        Public Sub New()
            Text = "1 : n"
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(284, 120)
            Dim label As New Label() With {.Text = "1 :", .Left = 12, .Top = 14, .Width = 40}
            Dim ok As New Button() With {.Text = "OK", .DialogResult = DialogResult.OK, .Left = 116, .Top = 86}
            Dim cancel As New Button() With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Left = 197, .Top = 86}
            Controls.AddRange(New Control() {label, mScale, mInfo, ok, cancel})
            AcceptButton = ok
            CancelButton = cancel
        End Sub

        ''' <summary>Shows the picture's size at the chosen scale; OK stores the scale in the printer.</summary>
        Public Function Display(picture As vp_Picture, printer As Print_PHYSICAL) As DialogResult
            ' NumericUpDown rejects a Value outside its range, hence the clamp: a scale of 50
            ' stays 50, 0.5 becomes 1 and 250000 becomes 100000.
            mScale.Value = CDec(System.Math.Max(1, System.Math.Min(100000, printer.Scale)))
            picture.Reset()
            ' Bounds is read once, after Reset, and the same size is reused by every later update
            ' of the text.
            Dim b = picture.Bounds
            ' The millimetres per drawing unit for the viewport's printer measure.
            Dim mm = vp_Viewport.UnitInMillimetre(picture.Viewport.PrinterMeasure)
            ' Printed size = drawing size × mm per unit ÷ n. For example, bounds of 5000 × 2000
            ' units at 1 mm per unit and n = 50 show "100 x 40 mm".
            AddHandler mScale.ValueChanged, Sub() mInfo.Text = String.Format("{0:0} x {1:0} mm", b.Width * mm / mScale.Value, b.Height * mm / mScale.Value)
            ' Filled once here, because assigning the scale above happened before the handler was
            ' attached and raised no update.
            mInfo.Text = String.Format("{0:0} x {1:0} mm", b.Width * mm / mScale.Value, b.Height * mm / mScale.Value)
            Dim result = ShowDialog()
            ' Only OK writes the scale back; Cancel leaves the printer's earlier scale as it was.
            If result = DialogResult.OK Then printer.Scale = mScale.Value
            Return result
        End Function
    End Class

End Namespace
