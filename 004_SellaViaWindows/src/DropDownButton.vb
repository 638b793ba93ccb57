Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

''' <summary>
''' A small round-cornered button with a gradient face (ColorUp1 to ColorUp2, ColorDown while
''' pressed), a ColorLine border and an arrow: pointing down for Down, up for Drop. An Image,
''' when set, is drawn instead of the arrow.
''' </summary>
Public Class DropDownButton
    Inherits Control

    Public Enum ButtonStyle
        [Down]
        Drop
    End Enum

    Private _Style As ButtonStyle = ButtonStyle.Down
    ''' <summary>
    ''' True from mouse down until mouse up, and OnPaint then fills with ColorDown instead of the
    ''' gradient.
    ''' </summary>
    Private _Pressed As Boolean

    Public Sub New()
        ' UserPaint and AllPaintingInWmPaint leave all drawing to OnPaint, double buffering keeps
        ' repaints from flickering, ResizeRedraw repaints after every size change, and a
        ' transparent BackColor is allowed.
        SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw, True)
    End Sub

    Public Property ColorUp1 As Color = Color.White
    Public Property ColorUp2 As Color = Color.SkyBlue
    Public Property ColorDown As Color = Color.LightSteelBlue
    Public Property ColorLine As Color = Color.Blue
    Public Property Image As Image

    Public Property Style As ButtonStyle
        Get
            Return _Style
        End Get
        Set(value As ButtonStyle)
            _Style = value
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        ' The flag is set before Invalidate so the queued repaint shows the pressed face.
        _Pressed = True
        Invalidate()
        MyBase.OnMouseDown(e)
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        _Pressed = False
        Invalidate()
        MyBase.OnMouseUp(e)
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        Dim g = e.Graphics
        g.SmoothingMode = SmoothingMode.AntiAlias
        ' One pixel less in each direction keeps the right and bottom border strokes inside the
        ' control; a width or height of 1 or less leaves nothing to draw.
        Dim r As New Rectangle(0, 0, Width - 1, Height - 1)
        If r.Width <= 0 OrElse r.Height <= 0 Then Exit Sub
        Using path = RoundRect(r, 3)
            If _Pressed Then
                Using b As New SolidBrush(ColorDown)
                    g.FillPath(b, path)
                End Using
            Else
                Using b As New LinearGradientBrush(r, ColorUp1, ColorUp2, LinearGradientMode.Vertical)
                    g.FillPath(b, path)
                End Using
            End If
            Using p As New Pen(ColorLine)
                g.DrawPath(p, path)
            End Using
        End Using
        If Image IsNot Nothing Then
            ' The image is centred at its own size, not scaled, and the arrow is skipped.
            g.DrawImage(Image, (Width - Image.Width) \ 2, (Height - Image.Height) \ 2)
            Exit Sub
        End If
        ' The arrow size is a quarter of the shorter side. For a 20x16 button, cx = 10, cy = 8 and
        ' s = 4, so the Down arrow is (6, 6), (14, 6), (10, 10).
        Dim cx = Width / 2.0F, cy = Height / 2.0F, s = System.Math.Min(Width, Height) / 4.0F
        Dim tri As PointF()
        If _Style = ButtonStyle.Down Then
            tri = {New PointF(cx - s, cy - s / 2), New PointF(cx + s, cy - s / 2), New PointF(cx, cy + s / 2)}
        Else
            ' Drop mirrors the Down triangle about cy, giving (6, 10), (14, 10), (10, 6) in the
            ' same example.
            tri = {New PointF(cx - s, cy + s / 2), New PointF(cx + s, cy + s / 2), New PointF(cx, cy - s / 2)}
        End If
        Using b As New SolidBrush(ColorLine)
            g.FillPolygon(b, tri)
        End Using
    End Sub

    ''' <summary>
    ''' Each corner arc sits in a d x d box, where d is twice the radius. The arcs run clockwise
    ''' from the top-left corner starting at 180 degrees, and AddArc joins consecutive arcs with
    ''' straight edges. CloseFigure then draws the left edge back to the start.
    ''' </summary>
    Private Shared Function RoundRect(r As Rectangle, radius As Integer) As GraphicsPath
        Dim p As New GraphicsPath()
        Dim d = radius * 2
        p.AddArc(r.X, r.Y, d, d, 180, 90)
        p.AddArc(r.Right - d, r.Y, d, d, 270, 90)
        p.AddArc(r.Right - d, r.Bottom - d, d, d, 0, 90)
        p.AddArc(r.X, r.Bottom - d, d, d, 90, 90)
        p.CloseFigure()
        Return p
    End Function
End Class
