' Draws one straight tension bar segment as a rectangle at the given offsets. It is filled with a
' blue gradient for stainless steel and a gray one otherwise. The constructor sets the colours and
' geometry. Draw fills through DrawBrush and then lets the base class draw.
Imports HIT.Graphic
Imports HIT.Contract
Imports SellaVia.ViewGraphic

Namespace Global.RENVAREX.Graphic
<Serializable()> _
Public Class TensionBarPart
    Inherits vp_PartPicture

    Private contur As vp_Rectangle

    Private Color1 As System.Drawing.Color
    Private Color2 As System.Drawing.Color

    Public Sub New(ByVal tensionBarPart As ITensionBarPart, ByVal viewPort As vp_Viewport, ByVal partOffsetX As Double, ByVal partOffsetY As Double)
        Me.Viewport = viewPort

        If tensionBarPart.IsStainlessSteel = True Then
            Color1 = System.Drawing.Color.RoyalBlue
            Color2 = System.Drawing.Color.DeepSkyBlue
        Else
            Color1 = System.Drawing.Color.Gray
            Color2 = System.Drawing.Color.LightGray
        End If

        ' Only length parts get a rectangle, sized by Length and ds.
        If TypeOf tensionBarPart Is ITensionBarPartLength Then
            Dim tensionBarPartLength As ITensionBarPartLength = tensionBarPart
            contur = New vp_Rectangle()
            Me.Add(contur)
            contur.SetValueC(partOffsetX, partOffsetY, tensionBarPartLength.Length, tensionBarPart.ds)
        End If
    End Sub

    Private Sub DrawBrush(ByVal g As System.Drawing.Graphics,
                          ByVal poly As vp_Polygon,
                          ByVal Color1 As System.Drawing.Color,
                          ByVal Color2 As System.Drawing.Color)

        ' Points are transformed to drawing coordinates first; with fewer than three points the
        ' fill is skipped.
        Dim p(poly.Count - 1) As Drawing.PointF
		For i As Integer = 0 To p.GetUpperBound(0)
			Me.Viewport.TransformPoint(poly.Point(i))
			p(i) = New Drawing.PointF(poly.Point(i).XDraw, poly.Point(i).YDraw)
		Next

        Dim iUBound As Integer
        iUBound = p.GetUpperBound(0)
		If iUBound <= 1 Then
			Exit Sub
		End If

        ' The gradient runs from the first point to the midpoint of the first and last points and
        ' is mirrored beyond that. For a four-point rectangle, that is the midpoint of points 0
        ' and 3.
        Dim fillBrush As New System.Drawing.Drawing2D.LinearGradientBrush(
                       p(0),
                       New Drawing.PointF((poly.Point(0).XDraw + poly.Point(poly.Count - 1).XDraw) / 2, (poly.Point(0).YDraw + poly.Point(poly.Count - 1).YDraw) / 2), Color1, Color2)
        fillBrush.WrapMode = Drawing2D.WrapMode.TileFlipX
        g.FillPolygon(fillBrush, p)
        fillBrush.Dispose()


    End Sub


    Public Overrides Sub Draw(ByRef objG As System.Drawing.Graphics)
        DrawBrush(objG, contur, Color1, Color2)
        MyBase.Draw(objG)
    End Sub
End Class
End Namespace
