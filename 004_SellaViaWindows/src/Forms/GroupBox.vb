' A group box that paints its own frame in BorderColor instead of the standard border. The frame's
' top edge runs through the middle of the caption. A BackColor patch behind the caption text
' breaks the line where the text sits.
Imports System.Windows.Forms
Imports System.Drawing

Namespace Forms
Public Class GroupBox
    Inherits System.Windows.Forms.GroupBox
    Dim m_borderColor As Color = Color.Black

    Public Property BorderColor() As Color
        Get
            Return m_borderColor
        End Get
        Set(ByVal Value As Color)
            m_borderColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Base painting is not called, so this method draws the whole control.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim g As Graphics = e.Graphics
        Dim mySize As SizeF = g.MeasureString(Me.Text, Me.Font, New SizeF(), Nothing, Text.Length, 1)
        ' A caption 14 pixels tall puts the top edge at y 7 and gives a height of Height - 8; the
        ' -1 on width and height keeps the right and bottom pen lines inside the control.
        Dim borderRect As New System.Drawing.Rectangle(0, CInt(mySize.Height / 2), Me.Width - 1, CInt(Me.Height - mySize.Height / 2 - 1))

        Using backBrush As New SolidBrush(Me.BackColor)
            e.Graphics.FillRectangle(backBrush, borderRect)
        End Using
        Using borderPen As New Pen(Me.BorderColor)
            e.Graphics.DrawRectangle(borderPen, borderRect)
        End Using

        Dim textRect As New Rectangle
        ' The caption starts 6 pixels from the left, over the frame's top edge.
        textRect.X = 6
        textRect.Y = 0
        textRect.Width = CInt(mySize.Width)
        textRect.Height = CInt(mySize.Height)

        Using textBackBrush As New SolidBrush(Me.BackColor)
            e.Graphics.FillRectangle(textBackBrush, textRect)
        End Using
        Using textBrush As New SolidBrush(Me.ForeColor)
            e.Graphics.DrawString(Me.Text, Me.Font, textBrush, textRect)
        End Using
    End Sub

End Class
End Namespace
