' A check box followed by a sentence in three labels, where the middle label stands for a "{0}"
' placeholder. Setting Text splits the string around the placeholder and lines the labels up one
' after another to the right of the check box. Reading Text joins the label texts again. A click
' on the control or on any label toggles the check box.
Imports System.ComponentModel
Imports System.Text

Public Class _1_3_VRd_Control

    Public Sub New()
        MyBase.New
        InitializeComponent()
    End Sub

    <Localizable(True)> _
    <Browsable(True)> _
    Public Overrides Property Text As String
        Get
            ' "{0}" is put back only while the middle label is visible, so text set with a
            ' placeholder reads back the same.
            Dim s As New StringBuilder
            s.Append(Me.lbl_statisfy1_3Vrd_Left.Text)
            If Me.lbl_statisfy1_3Vrd.Visible Then
                s.Append("{0}")
            End If
            s.Append(Me.lbl_statisfy1_3Vrd_Right.Text)
            Return s.ToString
        End Get
        Set(value As String)
            setText(value)
        End Set
    End Property

    Private Sub setText(ByVal text As String)
        Dim pos As Point
        ' Only the first "{0}" is split. Example: "a {0} b" gives "a " on the left label and " b"
        ' on the right label, since index + 3 skips the three placeholder characters.
        If text.Contains("{0}") Then
            Dim index As Integer = text.IndexOf("{0}")
            Me.lbl_statisfy1_3Vrd_Left.Text = text.Substring(0, index)
            Me.lbl_statisfy1_3Vrd_Right.Text = text.Substring(index + 3)
            Me.lbl_statisfy1_3Vrd.Visible = True
            Me.lbl_statisfy1_3Vrd_Right.Visible = True
        Else
            Me.lbl_statisfy1_3Vrd_Left.Text = text
            Me.lbl_statisfy1_3Vrd.Visible = False
            Me.lbl_statisfy1_3Vrd_Right.Visible = False
        End If
        ' Each label is placed at the previous control's X plus its width, so the layout follows
        ' the current label widths.
        pos = Me.cbx_statisfy1_3Vrd.Location
        pos.X += Me.cbx_statisfy1_3Vrd.Width
        Me.lbl_statisfy1_3Vrd_Left.Location = pos
        pos.X += Me.lbl_statisfy1_3Vrd_Left.Width
        Me.lbl_statisfy1_3Vrd.Location = pos
        pos.X += Me.lbl_statisfy1_3Vrd.Width
        Me.lbl_statisfy1_3Vrd_Right.Location = pos
    End Sub

    Public ReadOnly Property CheckBox As CheckBox
        Get
            Return Me.cbx_statisfy1_3Vrd
        End Get
    End Property

    Protected Overrides Sub OnMouseClick(e As System.Windows.Forms.MouseEventArgs)
        ' A click anywhere on the control toggles the check box in the same way a label click
        ' does.
        OnLabelMouseClick(Me, e)
    End Sub

    'Exakt auf den substring, wie die Bemessungsgrößen sollen angeklickt werden
    Private Sub OnLabelMouseClick(sender As Object, e As System.EventArgs) Handles lbl_statisfy1_3Vrd.Click, lbl_statisfy1_3Vrd_Left.Click, _
                lbl_statisfy1_3Vrd_Right.Click
        Me.cbx_statisfy1_3Vrd.Checked = Not cbx_statisfy1_3Vrd.Checked
    End Sub

End Class
