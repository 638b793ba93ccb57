Imports System.ComponentModel

''' <summary>
''' Shows the four labels side by side as one caption. The index label is pulled left by _dxIndex
''' pixels and drawn lower than the others.
''' </summary>
Public Class IndexLabel
    ''' <summary>
    ''' Pixels by which the index overlaps the notation label. This is applied only while the index
    ''' text is non-empty, and never beyond the blank room beside the notation's text (see
    ''' IndexOverlap).
    ''' </summary>
    Private _dxIndex As Integer = 4

    ''' <summary>
    ''' The overlap takes up only the blank room of the auto-sized notation label. Under Mono that
    ''' room is 3 pixels, and a 4-pixel overlap drew the index over the notation's last column (a
    ''' "d" read as "c").
    ''' </summary>
    Private Function IndexOverlap() As Integer
        If Index_Label.Text.Length = 0 Then Return 0
        Return Math.Max(0, Math.Min(_dxIndex, NotationLabel.Width - TextRenderer.MeasureText(NotationLabel.Text, NotationLabel.Font, Size.Empty, TextFormatFlags.NoPadding).Width))
    End Function


    ''' <summary>
    ''' The labels auto-size, so any text change resizes one of them and re-lays out all four.
    ''' </summary>
    Private Sub TextLabel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextLabel.Resize, NotationLabel.Resize, Index_Label.Resize, MeasureLabel.Resize
        Dim overlap As Integer = IndexOverlap()

        NotationLabel.Location = New Point(TextLabel.Width, 0)

        ' The index sits a quarter of the text label's height lower. A height of 13 gives 13 \ 4 =
        ' 3 pixels.
        Index_Label.Location = New Point(TextLabel.Width + NotationLabel.Width - overlap, TextLabel.Height \ 4)
        MeasureLabel.Location = New Point(TextLabel.Width + NotationLabel.Width - overlap + Index_Label.Width, 0)
        ' Raises this control's own Resize so IndexLabel_Resize shrinks or grows the outer size to
        ' fit.
        Me.OnResize(EventArgs.Empty)
    End Sub


    Public Overrides Function ToString() As String
        Return TextLabel.Text & NotationLabel.Text & Index_Label.Text & MeasureLabel.Text
    End Function

    Private Sub IndexLabel_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Dim overlap As Integer = IndexOverlap()

        ' Width is the sum of the four widths minus the overlap. Height ends at the bottom of the
        ' index label because it sits lowest.
        Me.Size = New Size(TextLabel.Width + NotationLabel.Width + Index_Label.Width + MeasureLabel.Width - overlap, Index_Label.Top + Index_Label.Height)
    End Sub

    <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Overrides Property Text As String
        Get
            Return TextLabel.Text
        End Get
        Set(value As String)
            TextLabel.Text = value
        End Set
    End Property
    <Localizable(True)>
    Public Property TextNotation As String
        Get
            Return NotationLabel.Text
        End Get
        Set(value As String)
            NotationLabel.Text = value
        End Set
    End Property

    <Localizable(True)>
    Public Property TextIndex As String
        Get
            Return Index_Label.Text
        End Get
        Set(value As String)
            Index_Label.Text = value
        End Set
    End Property

    <Localizable(True)>
    Public Property TextMeasure As String
        Get
            Return MeasureLabel.Text
        End Get
        Set(value As String)
            MeasureLabel.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Forwards clicks on any child label so the whole caption raises Click.
    ''' </summary>
    Private Sub TextLabel_Click(sender As Object, e As EventArgs) Handles TextLabel.Click, NotationLabel.Click, Index_Label.Click, MeasureLabel.Click
        Me.OnClick(e)
    End Sub

End Class
