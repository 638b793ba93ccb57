' Draws an anchor as a bar with a wider head at each end. The constructor traces a 12-point
' outline in model units and adds four cross lines at the head and taper boundaries. Draw converts
' the outline to screen coordinates and fills it with a gray gradient, then lets the base class
' draw its children.
Imports SellaVia.ViewGraphic
Imports System.Drawing
Imports System.Drawing.Drawing2D
<Serializable()>
Public Class Anchor
    Inherits vp_PartPicture

    ''' <summary>
    ''' Points run along the bottom edge from left to right, then along the top edge from right to
    ''' left. The cross lines and Draw use fixed indices into this outline, so the point order must
    ''' not change.
    ''' </summary>
    Private contour As New vp_Polygon


    Public Sub New(ByVal anchor As HIT.Contract.IAnchor, ByVal viewPort As vp_Viewport)
        Me.Viewport = viewPort
        Me.Add(contour)
        ' dz is the step on each side from head height d2 down to shaft height d1. Example: l=100,
        ' t1=10, t2=5, d1=10, d2=20 gives dz=5. The heads then cover x 0..10 and 90..100, and the
        ' shaft runs from x 15 to 85 over y 5..15.
        Dim dz As Double = (anchor.d2 - anchor.d1) / 2
        contour.NewPoint(0, 0)
        contour.NewPoint(anchor.t1, 0)
        contour.NewPointDelta(anchor.t2, dz)
        contour.NewPointDelta(anchor.l - 2 * (anchor.t1 + anchor.t2), 0)
        contour.NewPointDelta(anchor.t2, -dz)
        contour.NewPointDelta(anchor.t1, 0)
        contour.NewPointDelta(0, anchor.d2)
        contour.NewPointDelta(-anchor.t1, 0)
        contour.NewPointDelta(-anchor.t2, -dz)
        contour.NewPointDelta(-anchor.l + 2 * (anchor.t1 + anchor.t2), 0)
        contour.NewPointDelta(-anchor.t2, dz)
        contour.NewPointDelta(-anchor.t1, 0)
        Dim l As New vp_Line
        Me.Add(l)
        ' Each line joins a bottom point to its mirror point on the top edge (3-8, 4-7, 2-9,
        ' 1-10). These lines mark where the heads, tapers and shaft meet.
        l.SetValue(contour.Point(3), contour.Point(8))
        l = New vp_Line
        Me.Add(l)
        l.SetValue(contour.Point(4), contour.Point(7))
        l = New vp_Line
        Me.Add(l)
        l.SetValue(contour.Point(2), contour.Point(9))
        l = New vp_Line
        Me.Add(l)
        l.SetValue(contour.Point(1), contour.Point(10))
    End Sub

    Public Overrides Sub Draw(ByRef objG As Graphics)
        ' The fill runs only when the outline has three or more points, because fewer cannot form
        ' a polygon.
        Dim objPoints(contour.Count - 1) As PointF
        If objPoints.GetUpperBound(0) > 1 Then
            Dim i As Integer
            For i = 0 To objPoints.GetUpperBound(0)
                ' TransformPoint fills in XDraw/YDraw, and the gradient below reads those values
                ' too, so this loop must run first.
                Viewport.TransformPoint(contour.Point(i))
                objPoints(i) = New PointF(contour.Point(i).XDraw, contour.Point(i).YDraw)
            Next

            Dim Color1 As Color = Drawing.Color.Gray
            Dim Color2 As Color = Drawing.Color.LightGray

            ' The gradient runs from point 0 halfway toward point 11, the top-left corner.
            ' TileFlipX mirrors it across the other half, so the shading goes gray, light, gray
            ' across the height.
            Dim lgb As LinearGradientBrush = New LinearGradientBrush( _
                New PointF(contour.Point(0).XDraw, contour.Point(0).YDraw), _
                New PointF(contour.Point(0).XDraw + (contour.Point(11).XDraw - contour.Point(0).XDraw) / 2.0F, contour.Point(0).YDraw + (contour.Point(11).YDraw - contour.Point(0).YDraw) / 2.0F), _
                Color1, Color2)
            lgb.WrapMode = WrapMode.TileFlipX
            objG.FillPolygon(lgb, objPoints)
            lgb.Dispose()
        End If
        MyBase.Draw(objG)
    End Sub

End Class
