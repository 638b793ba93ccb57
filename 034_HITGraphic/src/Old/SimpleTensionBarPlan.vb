' Draws a tension bar in plan as a single rectangle from SetValueC, filled with a grey gradient
' under the base outline. The constructor sets the viewport and then calls the overridable
' CreateBar, which must assign leftBar because Draw fills it.
Imports SellaVia
Imports SellaVia.ViewGraphic
Imports HIT.Contract.Old

Imports System.Drawing.Drawing2D

Namespace Old
<Serializable>
Public Class SimpleTensionBarPlan
    Inherits vp_PartPicture

    ''' <summary>
    ''' It is protected so that a subclass's CreateBar can assign it.
    ''' </summary>
    Protected leftBar As vp_Rectangle  'äußere Kante linke Seite

    Public Sub New(ByVal tensionBar As ITensionBar, ByVal viewPort As vp_Viewport)
        MyBase.New()

        Me.Viewport = viewPort
        Me.CreateBar(tensionBar)
    End Sub

    Protected Overridable Sub CreateBar(ByVal tensionBar As ITensionBar)
        leftBar = New vp_Rectangle
        MyBase.Add(leftBar)
        leftBar.SetValueC(0, 0, tensionBar.l, tensionBar.ds)
    End Sub

    Protected Sub DrawBrush(ByVal g As Graphics, ByVal poly As vp_Polygon, ByVal Color1 As System.Drawing.Color, ByVal Color2 As System.Drawing.Color)
        Dim pt(poly.Count - 1) As PointF
        ' A fill needs at least three points. The gradient runs from the first point to the
        ' midpoint of the first and last point, then mirrors back to Color1 at the last point.
        If pt.GetUpperBound(0) > 1 Then
            For i = 0 To pt.GetUpperBound(0)
                Me.Viewport.TransformPoint(poly.Point(i))
                pt(i) = New PointF(poly.Point(i).XDraw, poly.Point(i).YDraw)
            Next
            Dim pp2 As New PointF((poly.Point(0).XDraw + poly.Point(poly.Count - 1).XDraw) / 2, _
                                  (poly.Point(0).YDraw + poly.Point(poly.Count - 1).YDraw) / 2)
            Dim myBrush As New LinearGradientBrush(New PointF(poly.Point(0).XDraw, poly.Point(0).YDraw), _
                                                   pp2, Color1, Color2)
            myBrush.WrapMode = WrapMode.TileFlipX
            g.FillPolygon(myBrush, pt)
            myBrush.Dispose()
        End If
    End Sub

    Public Overrides Sub Draw(ByRef objG As System.Drawing.Graphics)
        ' The bar is filled before MyBase.Draw so that the outlines stay visible on top.
        DrawBrush(objG, leftBar, Color.Gray, Color.LightGray)
        MyBase.Draw(objG)
    End Sub
End Class
End Namespace
