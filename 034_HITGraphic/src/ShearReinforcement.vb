' Builds and draws the outline of a bent shear bar between two part indices, as one closed polygon
' of straight runs and arcs. The constructor first walks the parts before startPart only to find
' where the range begins. It then walks startPart to endPart along one edge, jumps across the
' bar's diameter at the end, and walks the same parts backward along the opposite edge. Draw pairs
' each forward point with its mirror on the return edge and fills the strips between them with a
' gradient. The colour depends on whether the first part of the range is stainless steel.
Option Explicit On

Imports SellaVia
Imports SellaVia.ViewGraphic
Imports HIT.Contract
Imports System.Drawing.Drawing2D
Imports SellaVia.Math
Imports System.Math

Public Class ShearReinforcement
    Inherits vp_PartPicture

    ''' <summary>
    ''' Points are stored in order: forward edge, one end corner, then return edge. Draw depends on
    ''' this order.
    ''' </summary>
    Private contur As vp_Polygon
    Private Color1 As System.Drawing.Color
    Private Color2 As System.Drawing.Color
    
    Public Sub New(ByVal shearReinforcement As IShearReinforcement, viewPort As vp_Viewport, ByVal startPart As Integer, ByVal endPart As Integer)
        MyBase.New()

        Me.Viewport = viewPort

        contur = New vp_Polygon
        MyBase.Add(contur)
        ' With no parts the polygon stays empty and the colours keep their defaults, so Draw then
        ' fills nothing.
        If shearReinforcement Is Nothing OrElse shearReinforcement.Part Is Nothing OrElse shearReinforcement.Part.Count = 0 Then Exit Sub

        If shearReinforcement.Part(startPart).IsStainlessSteel = True Then
            ' Edelstahl blau
            Color1 = Color.RoyalBlue
            Color2 = Color.DeepSkyBlue
        Else
            ' 1.4401 grau
            Color1 = Color.Gray
            Color2 = Color.LightGray
        End If

        ' W is half the diameter: the forward edge lies W to one side of the path, and the end
        ' corner jumps 2W to the other side.
        Dim W As Double = shearReinforcement.Diameter / 2
        Dim p0 As Vector2D 'Start und EndPunkt
        Dim p1, p2 As Vector2D 'LinienAnfangs- EndPunkt
        Dim v As Vector2D
        'Hintergrund des Stabes zeichnen
        p0 = New Vector2D(shearReinforcement.StartX, shearReinforcement.StartY)
        ' This loop only moves p0; nothing is added to the outline before startPart.
        For i = 0 To startPart - 1
            If TypeOf shearReinforcement.Part(i) Is IShearReinforcementPartLength Then
                Dim stre As IShearReinforcementPartLength
                stre = shearReinforcement.Part(i)
                p1 = New Vector2D(0, 0)
                p2 = New Vector2D(stre.Length, 0)
                p2.Rotate(stre.Rotation)
                p1 += p0
                p2 += p0
                ' Only the bar's first straight part is offset sideways by W; later parts start
                ' from a p0 that is already on that edge.
                If i = 0 Then
                    'erster Abschnitt
                    'Ränder können bei diversen Ausführungen eckig sein
                    v = (p2 - p1).Normal
                    v *= W
                    p1 += v
                    p2 += v
                End If
                p0 = p2
            ElseIf TypeOf shearReinforcement.Part(i) Is IShearReinforcementPartArc Then
                Dim bo As IShearReinforcementPartArc
                bo = shearReinforcement.Part(i)
                Dim JumpRadius As Double = bo.Radius
                ' The arc end point is taken on radius plus W when the sweep rises and on radius
                ' minus W when it falls. Either way it lands on the same edge as the straight
                ' runs.
                If bo.ArcStart <= bo.ArcEnd Then
                    JumpRadius += W
                Else
                    JumpRadius -= W
                End If

                p1 = New Vector2D(JumpRadius, 0)
                p1.Rotate(bo.ArcEnd)
                p1 += New Vector2D(bo.Mx, bo.My)
                p0 = p1
            End If
        Next
        ' Straight parts add their own start point when the outline is empty, but an arc does not.
        ' A range that starts with an arc is therefore seeded with p0 here.
        If TypeOf shearReinforcement.Part(startPart) Is IShearReinforcementPartArc Then
            contur.CreatePoints(1)
            contur.SetPoint(0, p0.X, p0.Y)
        End If

        For i = startPart To endPart
            If TypeOf shearReinforcement.Part(i) Is IShearReinforcementPartLength Then
                Dim stre As IShearReinforcementPartLength
                stre = shearReinforcement.Part(i)
                p1 = New Vector2D(0, 0)
                p2 = New Vector2D(stre.Length, 0)
                p2.Rotate(stre.Rotation)
                p1 += p0
                p2 += p0
                ' This is the same sideways offset as in the pre-walk, applied only when the range
                ' starts at the first part.
                If startPart = 0 And contur.Count = 0 Then
                    'erster Abschnitt
                    'Ränder können bei diversen Ausführungen eckig sein
                    v = (p2 - p1).Normal
                    v *= W
                    p1 += v
                    p2 += v
                End If
                p0 = p2
                If contur.Count = 0 Then contur.NewPoint(p1.X, p1.Y)
                contur.NewPoint(p2.X, p2.Y)
            ElseIf TypeOf shearReinforcement.Part(i) Is IShearReinforcementPartArc Then
                Dim bo As IShearReinforcementPartArc
                bo = shearReinforcement.Part(i)
                Dim JumpRadius As Double = bo.Radius
                If bo.ArcStart <= bo.ArcEnd Then
                    JumpRadius += W
                Else
                    JumpRadius -= W
                End If
                ' Assigning to Integer rounds the result, giving about one segment per 9 degrees.
                ' A 90° sweep gives 10 segments, 95° gives 95/9 ≈ 10.56, which rounds to 11, and
                ' 4° or less gives 0.
                Dim PartCount As Integer = Ceiling(Abs(bo.ArcEnd - bo.ArcStart)) / 9
                ' dx and dy run from the current point to the arc centre.
                Dim dx As Double = bo.Mx - p0.X
                Dim dy As Double = bo.My - p0.Y
                contur.CreateCurve(dx, dy, bo.ArcEnd - bo.ArcStart, PartCount)

                ' The next part continues from the last point the curve added.
                p0.X = contur.Point(contur.Count - 1).X
                p0.Y = contur.Point(contur.Count - 1).Y
            End If
        Next

        'Ende nachbearbeiten (Ecke)
        Dim c As Integer = contur.Count - 1
        ' Here the outline turns at the end onto the opposite edge, one diameter away.
        If TypeOf shearReinforcement.Part(endPart) Is IShearReinforcementPartLength Then
            p1 = New Vector2D(contur.Point(c - 1).X, contur.Point(c - 1).Y)
            p2 = New Vector2D(contur.Point(c).X, contur.Point(c).Y)
            v = (p2 - p1).Normal
            ' This is the negative normal times 2W: with W 5, the corner point lies 10 across from
            ' the last forward point.
            v *= -W * 2
            p0 = p2 + v
        ElseIf TypeOf shearReinforcement.Part(endPart) Is IShearReinforcementPartArc Then
            Dim bo As IShearReinforcementPartArc = DirectCast(shearReinforcement.Part(endPart), IShearReinforcementPartArc)
            Dim JumpRadius As Double = bo.Radius
            ' The signs are the reverse of the forward pass, so the end point lands on the other
            ' edge of the arc.
            If bo.ArcStart <= bo.ArcEnd Then
                JumpRadius -= W
            Else
                JumpRadius += W
            End If

            p1 = New Vector2D(JumpRadius, 0)
            p1.Rotate(bo.ArcEnd)
            p1 += New Vector2D(bo.Mx, bo.My)
            p0 = p1
        End If
        contur.NewPoint(p0.X, p0.Y)

        'Hintergrund zurück
        For i = endPart To startPart Step -1
            If TypeOf shearReinforcement.Part(i) Is IShearReinforcementPartLength Then
                Dim stre As IShearReinforcementPartLength
                stre = shearReinforcement.Part(i)
                p1 = New Vector2D(0, 0)
                p2 = New Vector2D(stre.Length, 0)
                ' Adding 180 degrees walks the straight part in reverse.
                p2.Rotate(stre.Rotation + 180)
                p1 += p0
                p2 += p0
                p0 = p2
                contur.NewPoint(p2.X, p2.Y)
            ElseIf TypeOf shearReinforcement.Part(i) Is IShearReinforcementPartArc Then
                Dim bo As IShearReinforcementPartArc
                bo = shearReinforcement.Part(i)
                Dim JumpRadius As Double = bo.Radius
                Dim ArcEnd As Double = bo.ArcEnd
                Dim ArcStart As Double = bo.ArcStart
                If ArcEnd <= ArcStart Then
                    JumpRadius += W
                Else
                    JumpRadius -= W
                End If
                ' The segment count matches the forward arc, so both edges get the same number of
                ' points and Draw can pair them.
                Dim PartCount As Integer = Ceiling(Abs(ArcStart - ArcEnd)) / 9
                Dim dx As Double = bo.Mx - p0.X
                Dim dy As Double = bo.My - p0.Y
                ' The sweep has the opposite sign, so the arc is retraced backward.
                contur.CreateCurve(dx, dy, ArcStart - ArcEnd, PartCount)

                p0.X = contur.Point(contur.Count - 1).X
                p0.Y = contur.Point(contur.Count - 1).Y
            End If
        Next
    End Sub


    Public Overrides Sub Draw(ByRef objG As System.Drawing.Graphics)
        Dim C As Integer = contur.Count
        ' Point i pairs with point C−i−1, and each quad i, i+1, C−i−2, C−i−1 is a strip across the
        ' bar. For example, C 4 gives one quad 0, 1, 2, 3, while an empty outline draws nothing.
        For i = 0 To CInt(C / 2) - 2
            DrawBrush(objG, contur.Point(i), contur.Point(i + 1), contur.Point(C - i - 2), contur.Point(C - i - 1), Color1, Color2)
        Next
        MyBase.Draw(objG)
    End Sub

    Private Function MidPoint(ByVal p1 As PointF, ByVal p2 As PointF) As PointF
        Return New PointF((p1.X + p2.X) / 2, (p1.Y + p2.Y) / 2)
    End Function

    Private Sub DrawBrush(ByVal g As Graphics, ByVal p1 As vp_Point, ByVal p2 As vp_Point, ByVal p3 As vp_Point, ByVal p4 As vp_Point, ByVal Color1 As System.Drawing.Color, ByVal Color2 As System.Drawing.Color)
        Dim pt(3) As PointF
        Viewport.TransformPoint(p1)
        pt(0) = New PointF(p1.XDraw, p1.YDraw)
        Viewport.TransformPoint(p2)
        pt(1) = New PointF(p2.XDraw, p2.YDraw)
        Viewport.TransformPoint(p3)
        pt(2) = New PointF(p3.XDraw, p3.YDraw)
        Viewport.TransformPoint(p4)
        pt(3) = New PointF(p4.XDraw, p4.YDraw)

        ' The gradient runs from the forward edge's midpoint to the strip centre. TileFlipX
        ' mirrors it, so the return edge gets Color1 again, giving edge–centre–edge shading.
        Dim pp1 As PointF = MidPoint(pt(0), pt(1))
        Dim pp2 As PointF = MidPoint(pp1, MidPoint(pt(2), pt(3)))
        Dim myBrush As New LinearGradientBrush(pp1, pp2, Color1, Color2)
        myBrush.WrapMode = WrapMode.TileFlipX
        g.FillPolygon(myBrush, pt)
        myBrush.Dispose()
    End Sub
End Class
