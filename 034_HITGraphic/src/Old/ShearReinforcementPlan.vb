' Draws a shear bar in plan as a single rectangle, l long and ds high, filled with a grey gradient
' and then outlined by the base picture. The constructor stores the viewport and then picks an
' Init overload by runtime type. It tests IShearReinforcementALD first, then IQS6Typ1, then the
' plain interface. Subclasses change the shape by overriding Init and the fill by overriding
' FillBrush.
Imports SellaVia
Imports SellaVia.ViewGraphic
Imports HIT.Contract.Old

Imports System.Drawing.Drawing2D

Namespace Old
<Serializable>
Public Class ShearReinforcementPlan
    Inherits vp_PartPicture

    ''' <summary>
    ''' Every Init here sets it, and FillBrush reads it, so a subclass whose Init does not set it
    ''' must also override FillBrush.
    ''' </summary>
    Private Bar As vp_Rectangle 'Kante

    Public Sub New(ByVal shearReinforcement As IShearReinforcementStandard, viewPort As vp_Viewport)
        MyBase.New
        ' Init runs from this base constructor, so a subclass override of Init executes before the
        ' subclass constructor body.
        Me.Viewport = viewPort

        If TypeOf shearReinforcement Is IShearReinforcementALD Then
            Me.Init(DirectCast(shearReinforcement, IShearReinforcementALD))
        ElseIf TypeOf shearReinforcement Is IQS6Typ1 Then
            Me.Init(DirectCast(shearReinforcement, IQS6Typ1))
        Else
            Me.Init(shearReinforcement)
        End If
    End Sub

    Protected Sub DrawBrush(ByVal g As Graphics, ByVal poly As vp_Polygon, ByVal Color1 As System.Drawing.Color, ByVal Color2 As System.Drawing.Color)
        ' For a polygon with no points the array is empty and its upper bound is -1, so nothing is
        ' drawn; a fill needs at least three points.
        Dim pt(poly.Count - 1) As PointF
        If pt.GetUpperBound(0) > 1 Then
            For i = 0 To pt.GetUpperBound(0)
                Me.Viewport.TransformPoint(poly.Point(i))
                pt(i) = New PointF(poly.Point(i).XDraw, poly.Point(i).YDraw)
            Next
            ' The gradient runs from the first point to the midpoint of the first and last point.
            ' TileFlipX mirrors it beyond that, so the colour goes Color1, Color2 and back to
            ' Color1 at the last point.
            Dim pp2 As New PointF((poly.Point(0).XDraw + poly.Point(poly.Count - 1).XDraw) / 2, _
                                  (poly.Point(0).YDraw + poly.Point(poly.Count - 1).YDraw) / 2)
            Using myBrush As New LinearGradientBrush(New PointF(poly.Point(0).XDraw, poly.Point(0).YDraw), _
                                                   pp2, Color1, Color2)
                myBrush.WrapMode = WrapMode.TileFlipX
                g.FillPolygon(myBrush, pt)
            End Using
        End If
    End Sub

    Public Overrides Sub Draw(ByRef objG As System.Drawing.Graphics)
        ' The fill comes first so that the outlines drawn by the base class lie on top of it.
        FillBrush(objG)
        MyBase.Draw(objG)
    End Sub

    Protected Overridable Sub Init(ByVal shearReinforcement As IShearReinforcementStandard)
        Bar = New vp_Rectangle()
        MyBase.Add(Bar)
        Bar.SetValue(0, 0, shearReinforcement.l, shearReinforcement.ds)
    End Sub

    Protected Overridable Sub Init(ByVal shearReinforcement As IShearReinforcementALD)
        Bar = New vp_Rectangle()
        MyBase.Add(Bar)
        Bar.SetValue(0, 0, shearReinforcement.l, shearReinforcement.ds)
    End Sub

    Protected Overridable Sub Init(ByVal shearReinforcement As IQS6Typ1)
        Bar = New vp_Rectangle()
        MyBase.Add(Bar)
        Bar.SetValue(0, 0, shearReinforcement.l, shearReinforcement.ds)
    End Sub

    Protected Overridable Sub FillBrush(ByVal objG As System.Drawing.Graphics)
        DrawBrush(objG, Bar, Color.Gray, Color.LightGray)
    End Sub

End Class
End Namespace
