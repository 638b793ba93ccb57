' Builds and paints a closed polygon outlining a tension bar made of straight length parts and
' arcs. SetContour walks the first three parts forward along one edge of the bar, places a cap
' point on the far edge, then walks the same parts backward along the other edge. As a result,
' point i and point Count - 1 - i lie across the bar from each other. Draw relies on that pairing
' to fill the outline as a chain of quadrilaterals, each shaded with a mirrored gradient. When
' isCut is False, one straight piece of the list's total length replaces the parts.
Imports SellaVia.ViewGraphic
Imports HIT.Contract
Imports System.Drawing
Imports SellaVia.Math

<Serializable()> _
Public Class TensionBarPartArcList
    Inherits ATensionBarPart(Of ITensionBarPartList, vp_Polygon)
    Private _contur As vp_Polygon
    Private Color1 As Color
    Private Color2 As Color
    ''' <summary>
    ''' Set by SetContour to the end of the forward walk, relative to the part offset; it stays (0,
    ''' 0) until then.
    ''' </summary>
    Private _endPoint As New SellaVia.ViewGraphic.vp_Point(0, 0)
    Private _isCut As Boolean = True

    Public Sub New(parts As ITensionBarPartList, isCut As Boolean, viewPort As vp_Viewport, partOffsetX As Double, partOffsetY As Double)
        MyBase.New(parts, viewPort)
        _contur = New vp_Polygon(viewPort)
        m_graphic = _contur
        ' _isCut must be set before SetContour reads it to choose between walking part by part and
        ' drawing a single straight piece.
        _isCut = isCut
        SetContour(parts, _contur, partOffsetX, partOffsetY)
    End Sub

    Public ReadOnly Property EndPoint As vp_Point
        Get
            Return _endPoint
        End Get
    End Property

    ''' <summary>
    ''' Only parts 0 to 2 are used, so the list needs at least three parts. ds is half of part 0's
    ''' thickness, read through a DirectCast, so part 0 must implement ITensionBarPartLength. A
    ''' fresh polygon replaces _contur and is added to the base; Draw reads that polygon, while the
    ''' contur parameter is just a local from here on.
    ''' </summary>
    Protected Overrides Sub SetContour(parts As ITensionBarPartList, contur As vp_Polygon, partOffsetX As Double, partOffsetY As Double)
        Dim allPartIndex As Integer = 0 ' Das Teil, das gerade bearbeitet wird.
        Dim lastPartIndex As Integer = 2
        Dim pStart As Vector2D
        Dim pEnd As Vector2D
        Dim nRad As Vector2D
        Dim ie As Integer

        ' The first part's stainless flag picks the blue or the gray colour pair for the whole
        ' bar.
        If parts.Parts.Item(allPartIndex).IsStainlessSteel Then
            Color1 = Color.RoyalBlue
            Color2 = Color.DeepSkyBlue
        Else
            Color1 = Color.Gray
            Color2 = Color.LightGray
        End If

        contur = New vp_Polygon()
        _contur = contur
        MyBase.Add(_contur)
        Dim ds As Double = DirectCast(parts.Parts.Item(allPartIndex), ITensionBarPartLength).ds / 2
        ' Starting point: the part offset raised by half the bar thickness.
        Dim nextPoint As New Vector2D(partOffsetX, partOffsetY + ds)

        For i = 0 To allPartIndex - 1
            If TypeOf (parts.Parts.Item(i)) Is ITensionBarPartLength Then
                Dim rpart As ITensionBarPartLength = parts.Parts.Item(i)
                ' (Start)-Punkt, Ende und Winkel des Rechtecks in Abhiengigkeit der Steinart

                pStart = New Vector2D(0, 0)
                pEnd = New Vector2D(rpart.Length, 0)
                pEnd.Rotate(rpart.Rotation)

                'Offset für Rechteck
                pStart += nextPoint
                pEnd += nextPoint

                If i = 0 Then
                    'Richtung des Normalenvektors
                    nRad = (pEnd - pStart).Normal
                    nRad *= ds
                    pStart += nRad
                    pEnd += nRad

                End If
                nextPoint = pEnd
            ElseIf TypeOf (parts.Parts.Item(i)) Is ITensionBarPartArc Then
                Dim rpart As ITensionBarPartArc = parts.Parts.Item(i)
                Dim addRadius As Double = rpart.Radius
                If rpart.ArcStart <= rpart.ArcEnd Then
                    addRadius += ds 'Innen
                Else
                    addRadius -= ds 'Außerhalb
                End If
                pStart = New Vector2D(addRadius, 0)

                'der Ausgangspunkt des Bogenstücks soll seinen Endpunkt markieren
                pStart.Rotate(rpart.ArcEnd)
                pStart += New Vector2D(rpart.Mx, rpart.My)

                'Offset für Rechteck
                nextPoint = pStart
            End If
        Next
        ' An arc as the first part seeds the polygon with one point at the current position, so
        ' its curve starts from there.
        If TypeOf (parts.Parts.Item(allPartIndex)) Is ITensionBarPartArc Then
            contur.CreatePoints(1 + 0)
            contur.SetPoint(0, nextPoint.X, nextPoint.Y)
        End If

        ' Punkte nach rechts oben verschieben
        If _isCut Then
            ' Forward pass along the first edge. A length part adds its end point, rotated by its
            ' Rotation. The very first segment is pushed sideways by ds along its normal and also
            ' contributes its start point.
            For i = allPartIndex To lastPartIndex
                If TypeOf (parts.Parts.Item(i)) Is ITensionBarPartLength Then
                    Dim rpart As ITensionBarPartLength = parts.Parts.Item(i)
                    ' (Start)-Punkt, Ende und Winkel des Rechtecks in Abhiengigkeit der Steinart

                    pStart = New Vector2D(0, 0)
                    pEnd = New Vector2D(rpart.Length, 0)
                    If _isCut Then
                        pEnd.Rotate(rpart.Rotation)
                    End If

                    'Offset für Rechteck
                    pStart += nextPoint
                    pEnd += nextPoint

                    If allPartIndex = 0 And contur.Count = 0 Then
                        'Richtung des Normalenvektors
                        nRad = (pEnd - pStart).Normal
                        nRad *= ds
                        pStart += nRad
                        pEnd += nRad

                    End If
                    nextPoint = pEnd
                    If contur.Count = 0 Then
                        contur.NewPoint(pStart.X, pStart.Y)
                    End If
                    contur.NewPoint(pEnd.X, pEnd.Y)
                ElseIf TypeOf (parts.Parts.Item(i)) Is ITensionBarPartArc Then
                    Dim rpart As ITensionBarPartArc = parts.Parts.Item(i)
                    Dim addRadius As Double = rpart.Radius
                    If rpart.ArcStart <= rpart.ArcEnd Then
                        addRadius += ds 'Innen
                    Else
                        addRadius -= ds 'Außerhalb
                    End If

                    ' The segment count is the ceiling of the sweep divided by 9, then rounded by
                    ' CInt. A sweep of 90 gives 10 segments, and 100 gives 11.11, which rounds to
                    ' 11. The curve is built from the vector to the arc centre (Mx, My), and
                    ' nextPoint takes the last point the curve created.
                    Dim n_Arcs As Integer = CInt(Math.Ceiling(Math.Abs(rpart.ArcEnd - rpart.ArcStart)) / 9)
                    Dim dx As Double = rpart.Mx - nextPoint.X
                    Dim dy As Double = rpart.My - nextPoint.Y
                    contur.CreateCurve(dx, dy, rpart.ArcEnd - rpart.ArcStart, n_Arcs)
                    nextPoint.X = contur.Point(contur.Count - 1).X
                    nextPoint.Y = contur.Point(contur.Count - 1).Y
                End If
            Next
        Else
            ' Uncut: one straight segment of the list's total Length along +x, shifted by ds along
            ' its normal, stands in for all parts.
            pStart = New Vector2D(0, 0)
            pEnd = New Vector2D(parts.Length, 0)

            'Offset für Rechteck
            pStart += nextPoint
            pEnd += nextPoint

            If allPartIndex = 0 And contur.Count = 0 Then
                'Richtung des Normalenvektors
                nRad = (pEnd - pStart).Normal
                nRad *= ds
                pStart += nRad
                pEnd += nRad

            End If
            nextPoint = pEnd
            If contur.Count = 0 Then
                contur.NewPoint(pStart.X, pStart.Y)
            End If
            contur.NewPoint(pEnd.X, pEnd.Y)
            nextPoint.X = contur.Point(contur.Count - 1).X
            nextPoint.Y = contur.Point(contur.Count - 1).Y
        End If

        'Endpunkt der gesamten Stabteils (wird nach außen geführt)
        _endPoint = New vp_Point(nextPoint.X - partOffsetX, nextPoint.Y - partOffsetY)
        ' ie is the last forward point. The straight-part cap reads ie - 1, so the forward pass
        ' must have produced at least two points.
        ie = contur.Count - 1
        ' Punkt bis Maschinenkante bzw. Endkante führen
        If TypeOf (parts.Parts.Item(lastPartIndex)) Is ITensionBarPartLength Then
            'Richtung des vorletzten Punktes bei
            pStart = New Vector2D(contur.Point(ie - 1).X, contur.Point(ie - 1).Y)
            pEnd = New Vector2D(contur.Point(ie).X, contur.Point(ie).Y)
            'Richtung des Normalenvektors
            nRad = (pEnd - pStart).Normal
            ' Cap point for a straight last part: step across the bar along the reversed normal of
            ' the last edge by the full thickness 2 * ds; for example, ds = 6 gives a 12-unit
            ' step.
            nRad *= -ds * 2
            nextPoint = pEnd + nRad
        ElseIf TypeOf (parts.Parts.Item(lastPartIndex)) Is ITensionBarPartArc Then
            ' Cap point for an arc last part: the point at ArcEnd around the centre. ds is
            ' subtracted where the forward arc calculations add it, and added where they subtract
            ' it, which puts the point on the opposite edge.
            Dim rpart As ITensionBarPartArc = parts.Parts.Item(lastPartIndex)
            Dim addRadius As Double = rpart.Radius
            If rpart.ArcStart <= rpart.ArcEnd Then
                addRadius -= ds 'Innen
            Else
                addRadius += ds 'Außerhalb
            End If


            pStart = New Vector2D(addRadius, 0)
            'der Ausgangspunkt des Bogenstücks soll seinen Endpunkt markieren
            pStart.Rotate(rpart.ArcEnd)
            pStart += New Vector2D(rpart.Mx, rpart.My)

            nextPoint = pStart

        End If

        ' The cap point ends the forward edge and starts the return edge.
        contur.NewPoint(nextPoint.X, nextPoint.Y)

        ' Punkte nach links unten zurückführen und ergänzen
        If _isCut Then
            ' Return pass from the last part to the first. Straight parts are walked at Rotation +
            ' 180 so they head back. Each arc swaps start and end, so its sweep is negated and the
            ' second edge is traced in reverse.
            For i = lastPartIndex To allPartIndex Step -1
                If TypeOf (parts.Parts.Item(i)) Is ITensionBarPartLength Then
                    Dim rpart As ITensionBarPartLength = parts.Parts.Item(i)
                    ' (Start)-Punkt, Ende und Winkel des Rechtecks in Abhiengigkeit der Steinart

                    pStart = New Vector2D(0, 0)
                    pEnd = New Vector2D(rpart.Length, 0)
                    If _isCut Then
                        pEnd.Rotate(rpart.Rotation + 180)
                    Else
                        pEnd.Rotate(180)
                    End If

                    'Offset für Rechteck
                    pStart += nextPoint
                    pEnd += nextPoint

                    nextPoint = pEnd

                    contur.NewPoint(pEnd.X, pEnd.Y)
                ElseIf TypeOf (parts.Parts.Item(i)) Is ITensionBarPartArc Then
                    Dim rpart As ITensionBarPartArc = parts.Parts.Item(i)
                    Dim addRadius As Double = rpart.Radius
                    Dim ai_end As Double = rpart.ArcEnd
                    Dim ai_Start As Double = rpart.ArcStart
                    If ai_end <= ai_Start Then
                        addRadius += ds 'Innen
                    Else
                        addRadius -= ds 'Außerhalb
                    End If

                    Dim n_Arcs As Integer = CInt(Math.Ceiling(Math.Abs(ai_Start - ai_end)) / 9)
                    Dim dx As Double = rpart.Mx - nextPoint.X
                    Dim dy As Double = rpart.My - nextPoint.Y
                    contur.CreateCurve(dx, dy, ai_Start - ai_end, n_Arcs)
                    nextPoint.X = contur.Point(contur.Count - 1).X
                    nextPoint.Y = contur.Point(contur.Count - 1).Y
                End If
            Next
        Else
            ' Uncut return: one straight segment of the total Length, heading in -x from the cap
            ' point.
            pStart = New Vector2D(0, 0)

            pEnd = New Vector2D(parts.Length, 0)
            pEnd.Rotate(180)

            'Offset für Rechteck
            pStart += nextPoint
            pEnd += nextPoint

            nextPoint = pEnd

            contur.NewPoint(pEnd.X, pEnd.Y)
            nextPoint.X = contur.Point(contur.Count - 1).X
            nextPoint.Y = contur.Point(contur.Count - 1).Y
        End If
    End Sub

    ''' <summary>
    ''' Fills quadrilaterals that pair forward points i and i + 1 with return points Count - i - 2
    ''' and Count - i - 1, then lets the base draw. For 8 points, CInt(8 / 2) - 2 = 2, which gives
    ''' the quads (0,1,6,7), (1,2,5,6) and (2,3,4,5).
    ''' </summary>
    Public Overrides Sub Draw(ByRef objG As System.Drawing.Graphics)
        Dim nGPs As Integer ' n_points*2 points pro Körper, 2 init-points fuer gradientbrush
        nGPs = _contur.Count

        For i = 0 To CInt(nGPs / 2) - 2
            DrawMyBrush(objG, _contur.Point(i), _contur.Point(i + 1), _contur.Point(nGPs - i - 2), _contur.Point(nGPs - i - 1), Color1, Color2)
        Next
        MyBase.Draw(objG)
    End Sub

    Private Function MidPoint(ByVal p1 As PointF, ByVal p2 As PointF) As PointF
        Return New PointF((p1.X + p2.X) / 2, (p1.Y + p2.Y) / 2)
    End Function

    ''' <summary>
    ''' Transforms the four model points to screen coordinates, then fills the quad with a gradient
    ''' running from the midpoint of the p1-p2 edge to the quad centre. TileFlipX mirrors the
    ''' gradient beyond the centre, so the p3-p4 edge returns to Color1 with Color2 in the middle. A
    ''' new brush is created and disposed for each quad.
    ''' </summary>
    Private Sub DrawMyBrush(ByVal g As Graphics, p1 As SellaVia.ViewGraphic.vp_Point, p2 As SellaVia.ViewGraphic.vp_Point, p3 As SellaVia.ViewGraphic.vp_Point, p4 As SellaVia.ViewGraphic.vp_Point, ByVal Color1 As Color, ByVal Color2 As Color)
        Dim pnts As PointF() = New PointF(3) {}
        Viewport.TransformPoint(p1)
        pnts(0) = New PointF(p1.XDraw, p1.YDraw)
        Viewport.TransformPoint(p2)
        pnts(1) = New PointF(p2.XDraw, p2.YDraw)
        Viewport.TransformPoint(p3)
        pnts(2) = New PointF(p3.XDraw, p3.YDraw)
        Viewport.TransformPoint(p4)
        pnts(3) = New PointF(p4.XDraw, p4.YDraw)

        Dim pmitte1 As PointF = MidPoint(pnts(0), pnts(1))
        Dim pmitte2 As PointF = MidPoint(pnts(2), pnts(3))
        Dim pmitte As PointF = MidPoint(pmitte1, pmitte2)

        Dim lBrush As System.Drawing.Drawing2D.LinearGradientBrush
        lBrush = New System.Drawing.Drawing2D.LinearGradientBrush(pmitte1, pmitte, Color1, Color2)
        lBrush.WrapMode = System.Drawing.Drawing2D.WrapMode.TileFlipX
        g.FillPolygon(lBrush, pnts)
        lBrush.Dispose()
    End Sub
End Class
