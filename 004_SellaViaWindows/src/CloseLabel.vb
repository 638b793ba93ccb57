Imports System.ComponentModel

''' <summary>
''' A caption label with a small close button (a cross) at its right edge; a click on the button
''' raises CloseClicked while the label is Active.
''' </summary>
Public Class CloseLabel
    Inherits Label

    Public Event CloseClicked As EventHandler

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Adding the label to the container lets the container track it and dispose it along with its
    ''' other components.
    ''' </summary>
    Public Sub New(container As IContainer)
        container.Add(Me)
    End Sub

    Public Property Active As Boolean = True
    Public Property CloseButtonSize As Size = New Size(12, 12)
    Public Property CloseButtonCrossSize As Size = New Size(6, 6)

    Private ReadOnly Property CloseButtonBounds As Rectangle
        Get
            ' The button is vertically centred and sits 2 px in from the right edge. For example,
            ' a 100x20 label with the default 12x12 size gives X = 100 - 12 - 2 = 86, Y = (20 -
            ' 12) \ 2 = 4.
            Return New Rectangle(Width - CloseButtonSize.Width - 2, (Height - CloseButtonSize.Height) \ 2, CloseButtonSize.Width, CloseButtonSize.Height)
        End Get
    End Property

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        ' The base draws the text first, so the cross is painted over it.
        MyBase.OnPaint(e)
        If Not Active Then Return
        Dim b As Rectangle = CloseButtonBounds
        Dim cx As Integer = b.X + b.Width \ 2, cy As Integer = b.Y + b.Height \ 2
        ' Half of the default 6x6 cross is 3, so with the example centre (92, 10) the lines run
        ' from (89, 7) to (95, 13) and from (89, 13) to (95, 7).
        Dim hx As Integer = CloseButtonCrossSize.Width \ 2, hy As Integer = CloseButtonCrossSize.Height \ 2
        Using pen As New Pen(ForeColor, 2)
            e.Graphics.DrawLine(pen, cx - hx, cy - hy, cx + hx, cy + hy)
            e.Graphics.DrawLine(pen, cx - hx, cy + hy, cx + hx, cy - hy)
        End Using
    End Sub

    Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        ' The base raises MouseClick for every click; CloseClicked needs Active and a point inside
        ' the button bounds.
        If Active AndAlso CloseButtonBounds.Contains(e.Location) Then RaiseEvent CloseClicked(Me, EventArgs.Empty)
    End Sub
End Class
