' Draws a shear reinforcement stud in plan as a rectangle of width ds spanning startX to endX. It
' is shaded blue for stainless steel and gray otherwise. The constructor builds the four-point
' outline. Draw splits the outline into quads and fills each with a mirrored linear gradient
' through DrawBrush.
Imports HIT.Graphic
Imports SellaVia.ViewGraphic

Namespace Global.RENVAREX.Graphic
#Region "Shear reinforcement with stud"
<Serializable()> _
Public Class ShearReinforcementPlan
    Inherits vp_PartPicture

    Private contur As vp_Polygon
    Private Color1 As System.Drawing.Color
    Private Color2 As System.Drawing.Color

    Public Sub New(ByVal viewPort As vp_Viewport, ByVal ds As Double, startX As Double, endX As Double, isStainlessSteel As Boolean)
        Viewport = viewPort
        If isStainlessSteel Then
            Color1 = System.Drawing.Color.RoyalBlue
            Color2 = System.Drawing.Color.DeepSkyBlue
        Else
            Color1 = System.Drawing.Color.Gray
            Color2 = System.Drawing.Color.LightGray
        End If

        contur = New vp_Polygon()
        Me.Add(contur)
        ' The outline points are (0,0), (0,L), (-ds,L) and (-ds,0), with L = endX - startX, then
        ' moved by ds/2 and startX. Example with ds 10, startX 5 and endX 50: x runs from -5 to 5
        ' and y from 5 to 50.
        contur.NewPoint(0, 0)
        contur.NewPointDelta(0, endX - startX)
        contur.NewPointDelta(-ds, 0)
        contur.NewPointDelta(0, -endX + startX)
        contur.Move(ds / 2, startX)
    End Sub

    Public Overrides Sub Draw(ByRef objG As System.Drawing.Graphics)

        Dim iUpperBound As Integer = contur.Count
		' Pairs points i and i+1 with the two matching points counted from the end. With four
		' points, Round(4/2) - 2 is 0, so one quad of points 0, 1, 2 and 3 fills the whole
		' rectangle.
		For iCnt As Integer = 0 To CInt(Math.Round((iUpperBound / 2))) - 2
			DrawBrush(objG, contur.Point(iCnt), contur.Point(iCnt + 1), contur.Point(iUpperBound - iCnt - 2), contur.Point(iUpperBound - iCnt - 1), Color1, Color2)
		Next

        MyBase.Draw(objG)
    End Sub

    Private Function MidPoint(ByVal p1 As System.Drawing.PointF, ByVal p2 As System.Drawing.PointF) As System.Drawing.PointF
        Return New System.Drawing.PointF((p1.X + p2.X) / 2, (p1.Y + p2.Y) / 2)
    End Function

    Private Sub DrawBrush(ByVal g As System.Drawing.Graphics,
                          ByVal p1 As vp_Point,
                          ByVal p2 As vp_Point,
                          ByVal p3 As vp_Point,
                          ByVal p4 As vp_Point, Color1 As System.Drawing.Color, Color2 As System.Drawing.Color)

        Dim p(3) As Drawing.PointF
        Viewport.TransformPoint(p1)
        p(0) = New Drawing.PointF(p1.XDraw, p1.YDraw)
        Viewport.TransformPoint(p2)
        p(1) = New Drawing.PointF(p2.XDraw, p2.YDraw)
        Viewport.TransformPoint(p3)
        p(2) = New Drawing.PointF(p3.XDraw, p3.YDraw)
        Viewport.TransformPoint(p4)
        p(3) = New Drawing.PointF(p4.XDraw, p4.YDraw)

        ' p5 is the middle of edge 0-1, and p6 lies halfway from p5 to the middle of edge 2-3. The
        ' gradient therefore covers half the width, and TileFlipX mirrors it over the other half.
        Dim p5 As Drawing.PointF = MidPoint(p(0), p(1))
        Dim p6 As Drawing.PointF = MidPoint(p5, MidPoint(p(2), p(3)))

        Dim fillBrush As New System.Drawing.Drawing2D.LinearGradientBrush(p5, p6, Color1, Color2)
        fillBrush.WrapMode = Drawing2D.WrapMode.TileFlipX
        g.FillPolygon(fillBrush, p)
        fillBrush.Dispose()
    End Sub

End Class
#End Region
End Namespace
