''' <summary>
''' A label that keeps its width and grows in height to show all of its wrapped text.
''' </summary>
Public Class GrowLabel
    Inherits Label

    Public Sub New()
        AutoSize = False
    End Sub

    Private Sub ResizeToText()
        If Width <= 0 Then Return
        Dim sz As Size = TextRenderer.MeasureText(Text, Font, New Size(Width, Integer.MaxValue), TextFormatFlags.WordBreak)
        Height = sz.Height + Padding.Vertical
    End Sub

    Protected Overrides Sub OnTextChanged(e As EventArgs)
        MyBase.OnTextChanged(e)
        ResizeToText()
    End Sub

    Protected Overrides Sub OnFontChanged(e As EventArgs)
        MyBase.OnFontChanged(e)
        ResizeToText()
    End Sub

    Protected Overrides Sub OnSizeChanged(e As EventArgs)
        MyBase.OnSizeChanged(e)
        ResizeToText()
    End Sub
End Class
