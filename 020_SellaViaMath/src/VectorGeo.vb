Imports System.Drawing

''' <summary>
''' Shared helpers for 2D geometry on Vector2D. Angles are in degrees. Results that do not exist
''' come back as Nothing or False; only IsPointOnArc, IntersectionLineArc and ArcTrim can throw.
''' Tolerances are absolute and differ per method (1e-5 to 1e-3), so two methods can judge the same
''' borderline input differently.
''' </summary>
Public Class VectorGeo

#Region " Verschiedenes "

    ''' <summary>
    ''' Spiegelt einen Vektor ohne Verzeichnung.
    ''' </summary>
    ''' <param name="v">Der zu spiegelnde Vektor</param>
    ''' <param name="P_Basis">Das Spiegelungszentrum</param>
    ''' <param name="Angle">Die Achsenwinkel in Winkelgrad</param>
    ''' <remarks>Es wird der Ursprungsvektor verändert</remarks>
    Public Shared Sub Mirror(ByVal v As Vector2D, ByVal P_Basis As PointD, ByVal Angle As Double)
        ' Axis angles within 0.001 degrees of 0 or 90 are mirrored directly in double precision.
        ' Every other angle, including 180 or -90 for those same axes, goes through the
        ' transformation. Its result passes through PointF and so carries only single precision.
        ' The result is written back into v, and nothing is returned.
        Select Case Angle
            Case (-0.001) To 0.001
                ' Horizontal axis through P_Basis: y becomes 2*P_Basis.Y - y. Example: y = 5 with
                ' P_Basis.Y = 2 gives -1.
                Dim n As Double = v.Y
                n = n - P_Basis.Y
                n = -n
                n = n + P_Basis.Y
                v.Y = n
            Case 89.999 To 90.001
                ' Vertical axis through P_Basis: x becomes 2*P_Basis.X - x.
                Dim n As Double = v.X
                n = n - P_Basis.X
                n = -n
                n = n + P_Basis.X
                v.X = n
            Case Else
                'Move
                Dim dM As Zoom.Transformation = New Zoom.Transformation
                ' Move/-Move and RotZ(Angle)/RotZ(-Angle) enclose Mirror(1, -1, 1), which flips Y.
                ' Each outer step must stay paired with its inverse, in reverse order, or the
                ' mirror axis no longer passes through P_Basis at Angle.
                dM.Move(P_Basis.X, P_Basis.Y)
                dM.RotZ(Angle)
                dM.Mirror(1, -1, 1)
                dM.RotZ(-Angle)
                dM.Move(-P_Basis.X, -P_Basis.Y)

                Dim dP As PointF
                dM.SetPoint(New PointF(v.X, v.Y), dP)
                v.X = dP.X
                v.Y = dP.Y

        End Select
    End Sub

    ''' <summary>
    ''' Berechnet den Winkelhalbierenden zweier Vektoren.
    ''' </summary>
    ''' <param name="vec1" />
    ''' <param name="vec2" />
    ''' <returns>Winkelhalbierende als Vector2D</returns>
    ''' <remarks></remarks>
    Public Shared Function BisectorsOfAnAngle(ByVal vec1 As Vector2D, ByVal vec2 As Vector2D) As Vector2D

        ' The result is a direction, not a unit vector: the sum of the two unit vectors has a
        ' length between 0 and 2. Example: (2,0) and (0,3) give (1,1). Zero-length input returns
        ' Nothing.
        Dim r1 As Double = vec1.Length
        Dim r2 As Double = vec2.Length

        If r1 = 0 Or r2 = 0 Then Return Nothing

        ' Opposite vectors would sum to zero, so a new vector built from vec1 and turned by 90
        ' degrees is returned instead. It keeps vec1's length, and which of the two perpendiculars
        ' comes out depends on Rotate.
        If System.Math.Abs(System.Math.Abs(vec2.Angle - vec1.Angle) - 180) < 0.0001 Then
            Dim vec3 As New Vector2D(vec1)
            vec3.Rotate(90)
            Return vec3
        End If

        Return vec1 / r1 + vec2 / r2
    End Function

    ''' <summary>
    ''' Berechnet den Fußpunkt auf der gegebenen Strecke zum gegebenen Punkt.
    ''' Der Vector befindet sich innerhalb des Koordinatensystems   
    ''' </summary>
    ''' <param name="lP1">Start-Punkt der Strecke als Vector2D</param>
    ''' <param name="lP2">End-Punkt der Strecke als Vector2D</param>
    ''' <param name="P">Punkt zu dem Fusspunkt berechnet werden soll</param>
    ''' <returns>Der berechnete Fusspunkt als Vector2D oder NULL</returns>
    ''' <remarks></remarks>
    Public Shared Function GetPlumbPointOnLine(ByVal lP1 As Vector2D, ByVal lP2 As Vector2D, ByVal P As Vector2D) As Vector2D
        'DIRECT-TRANSLATION(OK)

        Dim Lge_l As Double = System.Math.Sqrt(System.Math.Pow(lP2.X - lP1.X, 2) + System.Math.Pow(lP2.Y - lP1.Y, 2))

        'Wenn die Linie vom Type Punkt dann auch keinen Fusspunkt
        If Lge_l < 0.0001 Then Return Nothing

        ' Lge_FP is the signed length of P's projection along lP1 to lP2, measured from lP1, and f
        ' = Lge_FP / Lge_l. Example: line (0,0)-(4,0) and P = (1,3) give Lge_FP = 1, f = 0.25 and
        ' the foot (1,0). The foot is not clamped: f below 0 or above 1 lies on the extension of
        ' the segment.
        Dim Lge_FP As Double = ((lP2.X - lP1.X) * (P.X - lP1.X) + (lP2.Y - lP1.Y) * (P.Y - lP1.Y)) / Lge_l

        Dim f As Double = System.Math.Sqrt(System.Math.Pow(Lge_FP, 2) / (System.Math.Pow(lP2.X - lP1.X, 2) + System.Math.Pow(lP2.Y - lP1.Y, 2)))
        If Lge_FP < 0 Then f = -f

        Return New Vector2D((lP2.X - lP1.X) * f + lP1.X, (lP2.Y - lP1.Y) * f + lP1.Y)
    End Function

    ''' <summary>
    ''' Berechnet den Fußpunkt auf der gegebenen Strecke zum gegebenen Punkt.
    ''' Wenn der Lotpunkt nicht auf der Strecke sein kann so wird NULL zurückgegeben
    ''' Der Vector befindet sich innerhalb des Koordinatensystems   
    ''' </summary>
    ''' <param name="lP1">Start-Punkt der Strecke als Vector2D</param>
    ''' <param name="lP2">End-Punkt der Strecke als Vector2D</param>
    ''' <param name="P">Punkt zu dem Fusspunkt berechnet werden soll</param>
    ''' <returns>Der berechnete Fusspunkt als Vector2D oder NULL</returns>
    ''' <remarks></remarks>
    Public Shared Function GetPlumbPointOnSection(ByVal lP1 As Vector2D, ByVal lP2 As Vector2D, ByVal P As Vector2D) As Vector2D
        'DIRECT-TRANSLATION(OK)

        Dim Lge_l As Double = System.Math.Sqrt(System.Math.Pow(lP2.X - lP1.X, 2) + System.Math.Pow(lP2.Y - lP1.Y, 2))
        'Wenn die Linie vom Type Punkt dann auch keinen Fusspunkt
        If Lge_l < 0.0001 Then Return Nothing

        Dim Lge_FP As Double = ((lP2.X - lP1.X) * (P.X - lP1.X) + (lP2.Y - lP1.Y) * (P.Y - lP1.Y)) / Lge_l
        Dim f As Double = System.Math.Sqrt(System.Math.Pow(Lge_FP, 2) / (System.Math.Pow(lP2.X - lP1.X, 2) + System.Math.Pow(lP2.Y - lP1.Y, 2)))
        If Lge_FP < 0 Then f = -f

        ' Both endpoints count as inside the segment. Example: P = (5,3) against (0,0)-(4,0)
        ' projects to 5, which is above 4, and gives Nothing.
        Select Case Lge_FP
            Case Is < 0 'Wenn nicht innerhalb der Geraden 
                Return Nothing
            Case Is > Lge_l 'Wenn nicht innerhalb der Geraden 
                Return Nothing
            Case Else
                Return New Vector2D((lP2.X - lP1.X) * f + lP1.X, (lP2.Y - lP1.Y) * f + lP1.Y)
        End Select

    End Function

    ''' <summary>Berechnet die Distanz zwischen zwei Vektoren</summary>
    Public Shared Function Distance(ByVal v1 As Vector2D, ByVal v2 As Vector2D) As Double
        Return (v2 - v1).Length
    End Function

    ''' <summary>Holt einen Punkt auf eine Linie mit einem spezifischen Abstand zum Startpunkt</summary>
    ''' <param name="v1">Startpunkt</param>
    ''' <param name="v2">Endpunkt</param>
    ''' <param name="distanceOfP1">Entfernung des zu bestimmenden Punktes vom Startpunkt P1</param>
    ''' <returns>Punkt auf der Linie in Abstand von P1</returns>
    Public Shared Function GetPointOnLineWithDistance(ByVal v1 As Vector2D, ByVal v2 As Vector2D, ByVal distanceOfP1 As Double) As Vector2D
        If (v2 - v1).Length = 0 Then Return Nothing

        ' The distance is measured along the direction from v1 to v2 and is not limited to the
        ' segment; negative values go backwards from v1. Example: v1 = (0,0), v2 = (3,4) and
        ' distance 10 give f = 2 and the point (6,8). Coincident points return Nothing.
        Dim f As Double = distanceOfP1 / Distance(v1, v2)
        Return New Vector2D(v1.X + f * (v2.X - v1.X), v1.Y + f * (v2.Y - v1.Y))
    End Function

    ''' <summary>Berechnet den Schnittpunkt zweier gegebener Linien</summary>
    ''' <param name="startPoint1">Startpunkt der ersten Linie</param>
    ''' <param name="directtion1">Richtungsvektor der ersten Linie</param>
    ''' <param name="startPoint2">Startpunkt der zweiten Linie</param>
    ''' <param name="directtion2">Richtungsvektor der zweiten Linie</param>
    Public Shared Function GetPointOfIntersectionOfTwoLines(ByVal startPoint1 As Vector2D, ByVal directtion1 As Vector2D, _
                                                            ByVal startPoint2 As Vector2D, ByVal directtion2 As Vector2D) As Vector2D

        ' Solves t*directtion1 - s*directtion2 = startPoint2 - startPoint1 and returns the point
        ' at t on the first line. Both lines are unbounded in both directions, and any solver
        ' status other than solved gives Nothing.
        Dim h As New EquationSolver2D(directtion1.X, -directtion2.X, startPoint2.X - startPoint1.X, _
                            directtion1.Y, -directtion2.Y, startPoint2.Y - startPoint1.Y)
        If h.SolutionStatus = EquationSolver2D.SolutionState.solved Then
            Dim t As Double = h.X
            Dim s As Double = h.Y
            Return startPoint1 + t * directtion1
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Unsigned angle in degrees, from 0 to 180, so the turning direction is lost. A zero-length
    ''' vector on either side gives 0.
    ''' </summary>
    Public Shared Function GetAngleBetweenTwoVectors(ByVal a As Vector2D, ByVal b As Vector2D) As Double
        If a.Abs * b.Abs <> 0 Then
            ' Rounding the cosine to 10 places keeps values such as 1.0000000000000002 inside [-1,
            ' 1]. Outside that range Acos returns NaN.
            Return System.Math.Acos(System.Math.Round((a * b) / (a.Abs * b.Abs), 10)) * 180 / System.Math.PI
        Else
            Return 0
        End If
    End Function

    ''' <summary>Prüft ob der Punkt sich auf der gleichen Seite der Linie als Winkeloberflaeche befindet</summary>
    ''' <param name="lP1">Starpunkt der Linie</param>
    ''' <param name="lP2">Endpunkt der Linie</param>
    ''' <param name="P">Zu prüfender Punkt</param>
    Public Shared Function IsPointOnRightSide(ByVal lP1 As Vector2D, ByVal lP2 As Vector2D, ByVal P As Vector2D) As Boolean

        If (lP2 - lP1).Length = 0 Then Return False


        Dim flP As Vector2D = GetPlumbPointOnLine(lP1, lP2, P)
        Dim plumbPointToP As Vector2D = P - flP
        Dim lineNormalDirection As Vector2D = (lP2 - lP1).Normal
        ' The vector from the foot to the point runs either along the line's Normal (angle 0) or
        ' against it (180). The 0.0001-degree bound only absorbs rounding. So True means the point
        ' lies on the side (lP2 - lP1).Normal points to, or exactly on the line. A degenerate line
        ' gives False.
        Return plumbPointToP.Length = 0 Or GetAngleBetweenTwoVectors(plumbPointToP, lineNormalDirection) < 0.0001

    End Function

    ''' <summary>Gibt den Schnittpunkt zweier Linien zurück</summary>
    ''' <param name="g11">Erster Vektor der ersten Linie</param>
    ''' <param name="g12">Zweiter Vektor der ersten Linie</param>
    ''' <param name="g21">Erster Vektor der zweiten Linie</param>
    ''' <param name="g22">Zweiter Vektor der zweiten Linie</param>
    ''' <returns>Ergibt den Schnittpunkt als Vector2D oder NULL, wenn keine zwei Schnittlinien vorhanden sind, z.B. bei parallelen Linien</returns>
    Public Shared Function IntersectionLineLine(ByVal g11 As Vector2D, ByVal g12 As Vector2D, ByVal g21 As Vector2D, ByVal g22 As Vector2D) As Vector2D
        Return IntersectionLineLine(g11, g12, g21, g22, False, False)
    End Function

    ''' <summary>Gibt den Schnittpunkt zweier Linien zurück</summary>
    ''' <param name="g11">Erster Vektor der ersten Linie</param>
    ''' <param name="g12">Zweiter Vektor der ersten Linie</param>
    ''' <param name="g21">Erster Vektor der zweiten Linie</param>
    ''' <param name="g22">Zweiter Vektor der zweiten Linie</param>
    ''' <param name="isOnG1">Gibt an, wenn der Schnittpunkt auf der Strecke der den ersten Linie liegen muss</param>
    ''' <param name="isOnG2">Gibt an, wenn der Schnittpunkt auf der Strecke der zweiten Linie liegen muss</param>
    ''' <returns>Ergibt den Schnittpunkt als Vector2D oder NULL, wenn keine zwei Schnittlinien vorhanden sind, z.B. bei parallelen Linien</returns>
    Public Shared Function IntersectionLineLine(ByVal g11 As Vector2D, ByVal g12 As Vector2D, ByVal g21 As Vector2D, ByVal g22 As Vector2D, ByVal isOnG1 As Boolean, ByVal isOnG2 As Boolean) As Vector2D

        '1. Schnittpunkt zweier Geraden finden
        Dim cut As Vector2D = IntersectionLineLine(New StraightLine(g11, g12 - g11), New StraightLine(g21, g22 - g21))
        If cut Is Nothing Then Return Nothing

        '2. Kontrollieren ob der Schnittpunkt an der eigentlichen Strecke liegen muss
        Dim cutRelatedToG1 As Double = -1
        ' This is the cut's position along each segment: 0 at the first point and 1 at the second.
        ' It is read from X unless the segment is nearly vertical. Rounding to 5 places lets cuts
        ' that miss 0 or 1 only through rounding count as on the segment, so segments that just
        ' touch intersect. Example: g11 = (0,0), g12 = (2,0) and cut (2,0) give 1, which passes. A
        ' segment shorter than 0.00001 on both axes keeps -1.
        If System.Math.Abs(g12.X - g11.X) > 0.00001 Then
            cutRelatedToG1 = System.Math.Round((cut.X - g11.X) / (g12.X - g11.X), 5)
        ElseIf System.Math.Abs(g12.Y - g11.Y) > 0.00001 Then
            cutRelatedToG1 = System.Math.Round((cut.Y - g11.Y) / (g12.Y - g11.Y), 5)
        End If

        Dim cutRelatedToG2 As Double = -1
        If System.Math.Abs(g22.X - g21.X) > 0.00001 Then
            cutRelatedToG2 = System.Math.Round((cut.X - g21.X) / (g22.X - g21.X), 5)
        ElseIf System.Math.Abs(g22.Y - g21.Y) > 0.00001 Then
            cutRelatedToG2 = System.Math.Round((cut.Y - g21.Y) / (g22.Y - g21.Y), 5)
        End If

        ' Both ends are inclusive: positions 0 and 1 pass.
        If isOnG1 And (cutRelatedToG1 < 0 Or cutRelatedToG1 > 1) Then Return Nothing
        If isOnG2 And (cutRelatedToG2 < 0 Or cutRelatedToG2 > 1) Then Return Nothing

        'Schnittpunkt zurückgeben
        Return cut
    End Function

    Private Shared Function IntersectionLineLine(ByVal g1 As StraightLine, ByVal g2 As StraightLine) As Vector2D
        ' Solves g1.Anchor + t*g1.Direction = g2.Anchor + s*g2.Direction. Only t is needed to
        ' build the point.
        Dim h As New EquationSolver2D(g1.Direction.X, -g2.Direction.X, g2.Anchor.X - g1.Anchor.X, g1.Direction.Y, -g2.Direction.Y, g2.Anchor.Y - g1.Anchor.Y)
        If h.SolutionStatus = EquationSolver2D.SolutionState.solved Then
            Dim t As Double = h.X, s As Double = h.Y
            Return g1.VPoint(t)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Inclusive test of whether angle lies on the way from angleStart to angleEnd in the direction
    ''' of increasing angle; when start exceeds end, the range wraps through 0. Example: start 300,
    ''' end 60. Then 10 gives True and 200 gives False. Equal start and end accept only that one
    ''' angle.
    ''' </summary>
    Public Shared Function CheckAngleBetweenStartAngleEndAngleDEG(ByVal angle As Double, ByVal angleStart As Double, ByVal angleEnd As Double) As Boolean


        ' VB Mod keeps the sign of the dividend (-30 Mod 360 = -30), so the +360 below is needed
        ' to bring every value into 0..360.
        angle = angle Mod 360
        angleStart = angleStart Mod 360
        angleEnd = angleEnd Mod 360

        If angle < 0 Then angle += 360
        If angleStart < 0 Then angleStart += 360
        If angleEnd < 0 Then angleEnd += 360

        If angleStart <= angleEnd Then
            Return angle >= angleStart And angle <= angleEnd
        ElseIf angle >= angleStart And angle <= 360 Then
            Return True
        ElseIf angle >= 0 And angle <= angleEnd Then
            Return True
        End If
        Return False

    End Function

    ''' <summary>
    ''' Returns the first crossing, cut1 before cut2, whose polar angle lies within
    ''' startAngleDEG..endAngleDEG. With onlyVectorDirection, the crossing must also lie ahead of
    ''' startPoint; its position must be above 0 after rounding, so startPoint itself fails.
    ''' endPoint only sets the direction and does not limit how far ahead the crossing lies. Nothing
    ''' comes back when no crossing qualifies.
    ''' </summary>
    Public Shared Function IntersectionLineCircle(ByVal center As Vector2D, ByVal radius As Double, _
                                                  ByVal startPoint As Vector2D, ByVal endPoint As Vector2D, _
                                                  ByVal startAngleDEG As Double, ByVal endAngleDEG As Double, _
                                                  ByVal onlyVectorDirection As Boolean) As Vector2D
        Dim cut1 As Vector2D = Nothing, cut2 As Vector2D = Nothing

        'Schnittpunkt mit der Linie suchen
        If Not IntersectionLineCircle(center, radius, startPoint, endPoint - startPoint, cut1, cut2) Then Return Nothing

        If cut1 IsNot Nothing Then

            Dim cutRelatedToG1 As Double = 0
            If System.Math.Abs(endPoint.X - startPoint.X) > 0.00001 Then
                ' Position along startPoint to endPoint: 0 at startPoint and 1 at endPoint. It is
                ' read from X unless the segment is nearly vertical. For a degenerate segment it
                ' stays 0, so the crossing fails the direction filter.
                cutRelatedToG1 = System.Math.Round((cut1.X - startPoint.X) / (endPoint.X - startPoint.X), 5)
            ElseIf System.Math.Abs(endPoint.Y - startPoint.Y) > 0.00001 Then
                cutRelatedToG1 = System.Math.Round((cut1.Y - startPoint.Y) / (endPoint.Y - startPoint.Y), 5)
            End If

            ' Atan2 yields -180..180 degrees. CheckAngleBetweenStartAngleEndAngleDEG brings it
            ' into 0..360 before comparing.
            If CheckAngleBetweenStartAngleEndAngleDEG(System.Math.Atan2(cut1.Y - center.Y, cut1.X - center.X) * 180 / System.Math.PI, startAngleDEG, endAngleDEG) And _
               (Not onlyVectorDirection Or cutRelatedToG1 > 0) Then
                Return cut1
            End If
        End If

        If cut2 IsNot Nothing Then

            Dim cutRelatedToG1 As Double = 0
            If System.Math.Abs(endPoint.X - startPoint.X) > 0.00001 Then
                cutRelatedToG1 = System.Math.Round((cut2.X - startPoint.X) / (endPoint.X - startPoint.X), 5)
            ElseIf System.Math.Abs(endPoint.Y - startPoint.Y) > 0.00001 Then
                cutRelatedToG1 = System.Math.Round((cut2.Y - startPoint.Y) / (endPoint.Y - startPoint.Y), 5)
            End If

            If CheckAngleBetweenStartAngleEndAngleDEG(System.Math.Atan2(cut2.Y - center.Y, cut2.X - center.X) * 180 / System.Math.PI, startAngleDEG, endAngleDEG) And _
               (Not onlyVectorDirection Or cutRelatedToG1 > 0) Then
                Return cut2
            End If

        End If
        Return Nothing

    End Function

    ''' <summary>Gibt den Schnittpunkt zwischen einem Kreis und einer Geraden aus</summary>
    ''' <param name="center">Mittelpunkt des Kreises</param>
    ''' <param name="radius">Radius des Kreises</param>
    ''' <param name="achorPoint">Startpunkt der Linie</param>
    ''' <param name="direction">Richtung der Linie</param>
    ''' <param name="cut1"></param>
    ''' <param name="cut2"></param>
    ''' <returns>Boolean ob es einen Schnittpunkt gibt</returns>
    Public Shared Function IntersectionLineCircle(ByVal center As Vector2D, ByVal radius As Double, ByVal achorPoint As Vector2D, ByVal direction As Vector2D, ByRef cut1 As Vector2D, ByRef cut2 As Vector2D) As Boolean
        '   DIRECT-TRANSLATION (OK)
        cut1 = Nothing : cut2 = Nothing

        ' The line is unbounded in both directions, so crossings behind achorPoint are returned
        ' too. There are three outcomes. False with both cuts Nothing when the line misses by more
        ' than 0.00001. True with only cut1 set when it touches within that tolerance. True with
        ' both set otherwise. Callers must check cut2 for Nothing.
        Dim circle As New Circle(center, radius)
        Dim straightLine As New StraightLine(achorPoint, direction)


        'Berechnet den Abstand des Kreises in Richtung der Geraden-Normale vom Basispunkt der Geraden aus
        Dim dist As Double = System.Math.Abs(direction.Normal * (circle.Center - achorPoint))

        'Prüft ob die Linie nicht in Schnitt mit dem Kreis kommen kann
        Dim xTolerance As Double = 0.00001
        If dist - xTolerance > circle.Radius Then Return False

        If System.Math.Abs(dist - circle.Radius) <= xTolerance Then
            '  Wenn die Linie den Kreis tangential gerade eben trifft

            'Normale Hilfslinie durch den Kreismittelpunkt
            Dim l As New StraightLine(circle.Center, straightLine.Direction.Normal)
            'Berechnet einen Schnittpunkt
            cut1 = IntersectionLineLine(straightLine, l)

            '!!!!! Hier gibt es vielleicht für den Fall eines tangentiellen Treffers noch das Problem des Filters
            ' Nach oben und unten Die Linie ist als Gerade definiert und trifft eben nur mit dem unteren Punkt auf den Kreis
            ' allerdings müsste man konsequenterweise die Linie ab dem Treffpunkt bis zum oberen Tangentialpunkt als 
            ' Schnitt auffassen

            If cut1 IsNot Nothing Then
                Return True
            Else
                Return False
            End If
        End If


        'Die Berechnung des Schnittes muss mit p und qVariable geschehen
        Dim lr_2 As Double = straightLine.Direction.X * straightLine.Direction.X + straightLine.Direction.Y * straightLine.Direction.Y
        ' Putting anchor + t*direction into the circle equation gives t² + p*t + q = 0, where p =
        ' 2 direction·(anchor - centre)/|direction|² and q = (|anchor - centre|² -
        ' r²)/|direction|². Example: centre (0,0), r = 5, anchor (-10,3), direction (1,0). Then p
        ' = -20 and q = 84, so t = 10 ± 4, and the cuts are (4,3) and (-4,3).
        Dim aXM As Double = straightLine.Anchor.X - circle.Center.X
        Dim aYM As Double = straightLine.Anchor.Y - circle.Center.Y
        Dim pVariable As Double = (2 * straightLine.Direction.X * aXM + 2 * straightLine.Direction.Y * aYM) / (lr_2)
        Dim qVariable As Double = (aXM * aXM + aYM * aYM - circle.Radius * circle.Radius) / (lr_2)


        'Berechnen der Lösungen
        Dim lTemp1 As Double = (-(pVariable) / 2) + (System.Math.Sqrt((pVariable / 2) * (pVariable / 2) - qVariable))
        ' The root term is never negative, so cut1 holds the larger parameter, further along
        ' direction, and cut2 the smaller one. t is a multiple of direction, not a distance.
        Dim lTemp2 As Double = (-(pVariable) / 2) - (System.Math.Sqrt((pVariable / 2) * (pVariable / 2) - qVariable))
        'Berchnen der Schnittpunkte
        cut1 = straightLine.VPoint(lTemp1)
        cut2 = straightLine.VPoint(lTemp2)

        Return True
    End Function

    ''' <summary>
    ''' p1E and p2E are points, and the spans are p1E - s and p2E - s. The result is True when p = s
    ''' + λ(p1E - s) + μ(p2E - s) with λ and μ both at least 0, which is the unbounded wedge at s;
    ''' there is no λ + μ ≤ 1 bound. Example: s = (0,0), p1E = (1,0), p2E = (0,1) and p = (5,5) give
    ''' λ = μ = 5, so True. Any solver status other than solved gives False.
    ''' </summary>
    Public Shared Function PointOnPlane2D(ByVal p As PointD, ByVal s As PointD, ByVal p1E As PointD, ByVal p2E As PointD) As Boolean
        '  ( p = s + lambda*p1E + mue*p2E )

        Dim e As New EquationSolver2D(p1E.X - s.X, p2E.X - s.X, p.X - s.X, p1E.Y - s.Y, p2E.Y - s.Y, p.Y - s.Y)

        'Überprüfen ob es keine Lösung für dieses Problem gibt
        If e.SolutionStatus = EquationSolver2D.SolutionState.solved Then
            Return (e.X >= 0 And e.Y >= 0)
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Same computation as the PointD overload. Both overloads must stay in step.
    ''' </summary>
    Public Shared Function PointOnPlane2D(ByVal p As Vector2D, ByVal s As Vector2D, ByVal p1E As Vector2D, ByVal p2E As Vector2D) As Boolean
        '  ( p = s + lambda*p1E + mue*p2E )

        Dim e As New EquationSolver2D(p1E.X - s.X, p2E.X - s.X, p.X - s.X, p1E.Y - s.Y, p2E.Y - s.Y, p.Y - s.Y)

        'Überprüfen ob es keine Lösung für dieses Problem gibt
        If e.SolutionStatus = EquationSolver2D.SolutionState.solved Then
            Return (e.X >= 0 And e.Y >= 0)
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Gibt an ob der sich der Punkt innerhalb des Bogens oder auf dem Bogen befindet
    ''' </summary>
    ''' <param name="centerPoint">Mittelpunkt des Bogens</param>
    ''' <param name="startPoint">Startpunkt des Bogens</param>
    ''' <param name="endPoint">Endpunkt des Bogens</param>
    ''' <param name="betweenPoint"></param>
    ''' <returns>Boolean ob der Punkt innerhalb des Bogens liegt</returns>
    ''' <remarks></remarks>
    Public Shared Function IsPointInArc(ByVal centerPoint As Vector2D, ByVal startPoint As Vector2D, ByVal betweenPoint As Vector2D, ByVal endPoint As Vector2D, ByVal testPoint As Vector2D) As Boolean

        ' betweenPoint must lie on the arc, inside it, because it picks which of the two arcs
        ' between start and end is meant. Each half, start to between and between to end, must
        ' span at most 180 degrees, because GetAngleBetweenTwoVectors only returns unsigned
        ' angles. Points closer to the centre than betweenPoint pass the radius test, so the whole
        ' sector counts, not only the arc line.
        Dim pointToTestVector As Vector2D = testPoint - centerPoint
        Dim startVector As Vector2D = startPoint - centerPoint
        Dim betweenVector As Vector2D = betweenPoint - centerPoint
        Dim endVector As Vector2D = endPoint - centerPoint

        'Testpunkt kann nicht auf Strecke sein wenn er näher am Mittelpunkt liegt als der Zwischenpunkt
        If betweenVector.Abs < pointToTestVector.Abs - 0.00001 Then Return False

        'Anhand des Winkels zwischen dem Zwischenpunkt und dem Testvektor bestimmen ob sich der Punkt von der Richtung des Zwischenpunktes auf dem Bogen oder außerhalb des Bogens befindet
        'Dazu muss jeweils der Winkel zwischen Zwischenvektor und Startvektor/Endvektor zum Winkel zwischen Zwischenvektor und Testvektor aufaddiert werden und jeweils einmal der Startvektor und einmal der Endvektor verwendet werden
        'Wenn von beiden Berechnungen auch der Testvektor aufeinen geraden Wert kommt, dann liegt der Punkt auf der Verbindung zwischen dem Zwischenpunkt und dem Mittelpunkt und zwar auf dem Bogen
        'Wenn dies auf beiden oder nur einem von ihnen nicht zutrifft, dann ist der Punkt nicht in der Richtung des Bogens und somit auch nicht auf dem Bogen

        Dim angle1 As Double = GetAngleBetweenTwoVectors(betweenVector, pointToTestVector) + GetAngleBetweenTwoVectors(startVector, pointToTestVector)
        ' This is angle additivity. The test vector lies between betweenVector and startVector
        ' exactly when the two partial angles add up to the whole one. Example: start 0°, between
        ' 45°, end 90°. A test at 20° gives 25 + 20 = 45, so True. A test at 120° gives 75 + 120
        ' on one side and 75 + 30 on the other. Neither matches 45, so False.
        If System.Math.Abs(GetAngleBetweenTwoVectors(betweenVector, startVector) - angle1) < 0.00001 Then Return True

        Dim angle2 As Double = GetAngleBetweenTwoVectors(betweenVector, pointToTestVector) + GetAngleBetweenTwoVectors(endVector, pointToTestVector)

        If System.Math.Abs(GetAngleBetweenTwoVectors(betweenVector, endVector) - angle2) < 0.00001 Then Return True

        'Kein Durchgang
        Return False

    End Function

    ''' <summary>
    ''' Prüft ob Testpunkt auf Bogen liegt
    ''' </summary>
    ''' <param name="centerPoint">Mittelpunkt des Bogens</param>
    ''' <param name="startPoint">Startpunkt des Bogens</param>
    ''' <param name="endPoint">Endpunkt des Bogens</param>
    ''' <param name="testPoint">Testpunkt, ob auf dem Bogen</param>
    ''' <param name="tolerance">Toleranz, wie groß die Abweichung des Punktes auf dem Bogen sein darf</param>
    ''' <returns></returns>
    Public Shared Function IsPointOnArc(ByVal centerPoint As Vector2D, ByVal startPoint As Vector2D, ByVal endPoint As Vector2D, ByVal testPoint As Vector2D, Optional ByVal tolerance As Double = 0.001) As Boolean

        ' tolerance serves twice: as the allowed radius difference and as degrees at both ends of
        ' the arc.
        Dim pointToTestVector As Vector2D = testPoint - centerPoint
        Dim startVector As Vector2D = startPoint - centerPoint
        Dim endVector As Vector2D = endPoint - centerPoint

        'Überprüfen, dass Start und Endpunkt auf dem selben Kreis liegen
        If System.Math.Abs(startVector.Length - endVector.Length) > tolerance Then
            ' This throws rather than returning False. IntersectionLineArc calls this method, so
            ' the exception reaches its callers as well.
            Throw New Exception("Start and end point does not lie on a common circular arc.") 'Mit enthaltener Toleranz
        End If

        'Kann nicht auf Bogen liegen, wenn nicht auch auf entsprechendem Kreis
        If System.Math.Abs(startVector.Length - pointToTestVector.Length) > tolerance Then Return False

        ' The span and the point's angle are both measured from the start in the direction of
        ' increasing angle, within 0..360. Example: start at 350°, end at 10°. The span is (10 -
        ' 350 + 360) Mod 360 = 20, a point at 0° gives 10, and so it lies on the arc. Equal start
        ' and end give a span of 0, so the arc never covers a full circle.
        Dim arcSpannungswinkel As Double = (endVector.Angle - startVector.Angle + 360) Mod 360
        Dim pointAngleOnArc As Double = (pointToTestVector.Angle - startVector.Angle + 360) Mod 360

        Return pointAngleOnArc >= -tolerance And pointAngleOnArc <= arcSpannungswinkel + tolerance
    End Function


    ''' <summary>
    ''' Prüft ob der Punkt auf einer Linie ist
    ''' </summary>
    ''' <param name="lineStartVector">Startvektor des Linienpunktes</param>
    ''' <param name="lineDirection">Richtung der Linie als Richtungsvektor</param>
    ''' <param name="pointOfLine">Punkt, der auf Linie liegen soll</param>
    ''' <returns>Boolean ob der Punkt auf der Linie liegt</returns>
    ''' <remarks></remarks>
    Public Shared Function IsPointOnLine(ByVal lineStartVector As Vector2D, ByVal lineDirection As Vector2D, ByVal pointOfLine As Vector2D) As Boolean
        Return IsPointOnLine(lineStartVector, lineDirection, -1, pointOfLine, 0.0001)
    End Function

    ''' <summary>
    ''' Prüft ob der Punkt auf einer Linie ist
    ''' </summary>
    ''' <param name="lineStartVector">Startvektor des Linienpunktes</param>
    ''' <param name="lineDirection">Richtung der Linie als Richtungsvektor</param>
    ''' <param name="lineLength">Falls die Linie eine Länge besitzt, dann kann diese angegeben werden, um zu prüfen, ob der Punkt auch auf der Strecke liegt (die Länge kann auch negativ sein für eine Gegenrichtungsstrecke) (Optional wenn -1, dann gibt es eine unendliche Gerade als Linie)</param>
    ''' <param name="pointOfLine">Punkt, der auf Linie liegen soll</param>
    ''' <returns>Boolean ob der Punkt auf der Linie liegt</returns>
    ''' <remarks></remarks>
    Public Shared Function IsPointOnLine(ByVal lineStartVector As Vector2D, ByVal lineDirection As Vector2D, ByVal lineLength As Double, ByVal pointOfLine As Vector2D) As Boolean
        Return IsPointOnLine(lineStartVector, lineDirection, lineLength, pointOfLine, 0.0001)
    End Function

    ''' <summary>
    ''' Prüft ob der Punkt auf einer Linie ist
    ''' </summary>
    ''' <param name="lineStartVector">Startvektor des Linienpunktes</param>
    ''' <param name="lineDirection">Richtung der Linie als Richtungsvektor</param>
    ''' <param name="pointOfLine">Punkt, der auf Linie liegen soll</param>
    ''' <param name="eps">Bestimmt die Genauigkeit, mit der der Punkt auf der Linie liegen muss. Kleinerer Wert = Geringere Toleranz. Muss ein positiver Wert sein, der nicht 0 ist.</param>
    ''' <returns>Boolean ob der Punkt auf der Linie liegt</returns>
    ''' <remarks></remarks>
    Public Shared Function IsPointOnLine(ByVal lineStartVector As Vector2D, ByVal lineDirection As Vector2D, ByVal pointOfLine As Vector2D, ByVal eps As Double) As Boolean
        Return IsPointOnLine(lineStartVector, lineDirection, -1, pointOfLine, eps)
    End Function

    ''' <summary>
    ''' Prüft ob der Punkt auf einer Linie ist
    ''' </summary>
    ''' <param name="lineStartVector">Startvektor des Linienpunktes</param>
    ''' <param name="lineDirection">Richtung der Linie als Richtungsvektor</param>
    ''' <param name="lineLength">Falls die Linie eine Länge besitzt, dann kann diese angegeben werden, um zu prüfen, ob der Punkt auch auf der Strecke liegt (die Länge kann auch negativ sein für eine Gegenrichtungsstrecke) (Optional wenn -1, dann gibt es eine unendliche Gerade als Linie)</param>
    ''' <param name="pointOfLine">Punkt, der auf Linie liegen soll</param>
    ''' <param name="eps">Bestimmt die Genauigkeit, mit der der Punkt auf der Linie liegen muss. Kleinerer Wert = Geringere Toleranz. Muss ein positiver Wert sein, der nicht 0 ist.</param>
    ''' <returns>Boolean ob der Punkt auf der Linie liegt</returns>
    ''' <remarks></remarks>
    Public Shared Function IsPointOnLine(ByVal lineStartVector As Vector2D, ByVal lineDirection As Vector2D, ByVal lineLength As Double, ByVal pointOfLine As Vector2D, ByVal eps As Double) As Boolean

        If lineDirection.Length = 0 Then Return (lineStartVector - pointOfLine).Length < eps

        'Parameter-Gleichung: 
        '   pointOfLine = startVector + t * lineDirection
        'Auflösen nach t unter der Annahme, dass lineDirection.X nicht 0 ist. Wenn lineDirection.X doch 0 ist, dann kann dies nur der Fall sein, wenn lineDirection.Y nicht 0 ist 
        'Sicherstellen, dass nicht durch 0 geteilt wird
        Dim t As Double = 0
        ' t is read from X unless the direction is almost vertical. The return line tests both
        ' axes, so this choice only avoids dividing by a near-zero component.
        If System.Math.Abs(lineDirection.X) > 0.0001 Then
            t = (pointOfLine.X - lineStartVector.X) / lineDirection.X
        ElseIf System.Math.Abs(lineDirection.Y) > 0.0001 Then
            t = (pointOfLine.Y - lineStartVector.Y) / lineDirection.Y
        End If

        ' The point must match the reconstructed line point within eps on each axis. With a
        ' lineLength of 0 or more, it must also lie ahead of the start, meaning the direction
        ' angles are equal within eps read as degrees, and at most lineLength + eps away from the
        ' start. Any negative lineLength, not only -1, leaves the line unbounded in both
        ' directions.
        Return System.Math.Abs(pointOfLine.X - (lineStartVector.X + t * lineDirection.X)) < eps AndAlso System.Math.Abs(pointOfLine.Y - (lineStartVector.Y + t * lineDirection.Y)) < eps AndAlso (lineLength < 0 OrElse (System.Math.Abs((pointOfLine - lineStartVector).Angle Mod 360 - lineDirection.Angle Mod 360) < eps AndAlso (pointOfLine - lineStartVector).Length < lineLength + eps))
    End Function

    ''' <summary>
    ''' Prüft ob sich der Punkt in der angegebenen Richtung befindet, welche anhand des Basispunktes und der Vergleichspunktes gegeben ist
    ''' </summary>
    ''' <param name="basePoint">Basis des Strahls der die Richtung beschreibt</param>
    ''' <param name="directionPoint">Vergleichspunkt in Richtung des Strahls</param>
    ''' <param name="p">Der Punkt der bestimmt werden soll</param>
    ''' <returns>Boolean ob sich der Punkt in Richtung des Strahls befindet</returns>
    ''' <remarks></remarks>
    Public Shared Function IsPointInSameDirection(ByVal basePoint As Vector2D, ByVal directionPoint As Vector2D, ByVal p As Vector2D) As Boolean
        'Direct-Translation
        Dim relationTo_x As Double = 0
        Dim relationTo_y As Double = 0
        Dim relationTo As Double = 0

        ' These are ratios of p's offset to the offset from base to direction point, one per axis.
        ' An axis whose offset is at most 0.00001 keeps 0. X is preferred, and Y is used when the
        ' X ratio is 0.
        If System.Math.Abs(directionPoint.X - basePoint.X) > 0.00001 Then relationTo_x = (p.X - basePoint.X) / (directionPoint.X - basePoint.X)
        If System.Math.Abs(directionPoint.Y - basePoint.Y) > 0.00001 Then relationTo_y = (p.Y - basePoint.Y) / (directionPoint.Y - basePoint.Y)

        If relationTo_x <> 0 Then
            relationTo = relationTo_x
        ElseIf relationTo_y <> 0 Then
            relationTo = relationTo_y
        End If

        ' True only when p lies on the line within 0.0001 and strictly ahead of basePoint, with a
        ' ratio above 0 (a ratio of 1 is directionPoint itself). Example: base (0,0) and direction
        ' point (2,0). Then p = (5,0) gives 2.5 and True, while (-1,0) or the base itself gives
        ' False.
        If System.Math.Abs(basePoint.X + relationTo * (directionPoint.X - basePoint.X) - p.X) < 0.0001 And System.Math.Abs(basePoint.Y + relationTo * (directionPoint.Y - basePoint.Y) - p.Y) < 0.0001 Then
            Return relationTo > 0
        End If

        Return False
    End Function

    ''' <summary>
    ''' Gibt den Abstand zwischen Punkt und Strecke zurück
    ''' </summary>
    ''' <param name="lA">Anfangspunkt der Strecke</param>
    ''' <param name="lE">Endpunkt der Strecke</param>
    ''' <param name="p">Punkt</param>
    ''' <returns>Abstand zwischen Punkt und Strecke als Double - Wert</returns>
    ''' <remarks></remarks>
    Public Shared Function GetDistancePointFromLine(ByVal p As Vector2D, ByVal lA As Vector2D, ByVal lE As Vector2D) As Double

        ' The point comes first in the parameter list here. The result is the distance to the
        ' segment: the perpendicular distance when the foot falls inside, else the distance to the
        ' nearer endpoint. Example: segment (0,0)-(4,0) and p = (6,3). The foot lies beyond the
        ' end, so the result is min(√45, √13) ≈ 3.61.
        Dim plumbPoint As Vector2D = GetPlumbPointOnSection(lA, lE, p)

        If plumbPoint IsNot Nothing Then
            Return (p - plumbPoint).Length
        End If

        'Die kürzeste Verbindung ist jetzt auf jeden Fall die kürzere Verbindung zwischen Punkt und Anfangspunkt der Strecke oder zwischen Punkt und Endpunkt der Strecke
        Return System.Math.Min((p - lA).Length, (p - lE).Length)

    End Function

    ''' <summary>Kontrolliert, ob zwei quadratische Objekte in Kollision sind</summary>
    ''' <param name="position1">Positionsvektor des zu testenden Rechtecks</param>
    ''' <param name="width1">Die Breite des zu testenden Rechtecks. Muss positiv sein.</param>
    ''' <param name="height1">Die Höhe des zu testenden Rechtecks. Muss positiv sein.</param>
    ''' <param name="position2">Positionsvektor des Vergleichsrechtecks</param>
    ''' <param name="width2">Die Breite des Vergleichsrechtecks. Muss positiv sein.</param>
    ''' <param name="height2">Die Höhe des Vergleichsrechtecks. Muss positiv sein.</param>
    Public Shared Function RectangleCollision(ByVal position1 As Vector2D, ByVal width1 As Double, ByVal height1 As Double, ByVal position2 As Vector2D, ByVal width2 As Double, ByVal height2 As Double) As Boolean
        ' position is the corner with the smallest X and the largest Y, so a rectangle covers
        ' X..X+width and Y-height..Y. Touching edges or corners count as collision because each
        ' separation test is strict. Example: (0,10) 5×5 and (5,5) 5×5 share the corner (5,5) and
        ' collide.
        Return Not (position2.Y - height2 > position1.Y OrElse position2.Y < position1.Y - height1 OrElse position2.X + width2 < position1.X OrElse position2.X > position1.X + width1)
    End Function

    ''' <summary>Kontrolliert, ob zwei Konturen in Kollision sind</summary>
    ''' <param name="contour1">Vektoren der Punkte, die die zu testende Kontur definieren. Mindestens zwei Vektoren müssen angegeben sein.</param>
    ''' <param name="contour2">Vektoren der Punkte, die die Vergleichskontur definieren. Mindestens zwei Vektoren müssen angegeben sein.</param>
    Public Shared Function ContourCollision(ByVal contour1 As Vector2D(), ByVal contour2 As Vector2D()) As Boolean

        ' Contours are closed: the last point connects back to the first through Mod. Any pair of
        ' edges that cross or touch, bounded on both segments, means collision. With no crossing
        ' edges, one contour lies wholly inside the other or they lie apart, so testing one vertex
        ' of each is enough. An empty array throws at index 0.
        Dim pointCount1 As Integer = contour1.Count
        Dim pointCount2 As Integer = contour2.Count

        'Kontrolle jeder Linie der ersten Kontur mit jeder der zweiten nach Kollision
        For i = 0 To pointCount1 - 1
            Dim startingIndex1 As Integer = i Mod pointCount1
            Dim endingIndex1 As Integer = (i + 1) Mod pointCount1

            For j = 0 To pointCount2 - 1
                Dim startingIndex2 As Integer = j Mod pointCount2
                Dim endingIndex2 As Integer = (j + 1) Mod pointCount2

                If IntersectionLineLine(contour1(startingIndex1), contour1(endingIndex1), contour2(startingIndex2), contour2(endingIndex2), True, True) IsNot Nothing Then
                    Return True
                End If

            Next j
        Next i

        'Wenn die Konturen nicht vieleckig schneiden, dann kann überprüft werden, ob eine der Konturen in der anderen liegt (Wenn alle Punkte der einen in der anderen liegen)
        If PointInPolygon(contour1(0), contour2) Or PointInPolygon(contour2(0), contour1) Then Return True

        Return False
    End Function

    ''' <summary>Kontrolliert, ob ein Kreis und eine Kontur in Kollision sind</summary>
    ''' <param name="center">Der Mittelpunkt des Testkreises</param>
    ''' <param name="radius">Der Radius des Testkreises: muss positiv und ungleich 0 sein.</param>
    ''' <param name="contour">Vektoren der Punkte, die die Vergleichskontur definieren. Mindestens zwei Vektoren müssen angegeben sein.</param>
    Public Shared Function CircleContourCollision(center As Vector2D, radius As Double, contour As Vector2D()) As Boolean
        ' Edges are closed as in ContourCollision. An edge collides when a crossing of its
        ' supporting line with the circle lies on the edge itself, checked by IsPointOnLine
        ' bounded by the edge length. A tangent edge counts through cut1 alone. If no edge
        ' collides, the contour collides only when it contains the centre.
        Dim pointCount As Integer = contour.Count

        For i As Integer = 0 To pointCount - 1
            Dim startingIndex As Integer = i Mod pointCount
            Dim endingIndex As Integer = (i + 1) Mod pointCount
            Dim cut1 As Vector2D = Nothing
            Dim cut2 As Vector2D = Nothing
            Dim startToEndFromContor As Vector2D = contour(endingIndex) - contour(startingIndex)


            'Da die Vektorstrecken auch in Kollision mit dem Kreis sein können, muss die Kollision für alle der Strecken-Punktpaare getestet werden
            If Not IntersectionLineCircle(center, radius, contour(startingIndex), startToEndFromContor, cut1, cut2) Then
                'Teste, ob der Startpunkt im Kreis liegt. Dann existiert auch eine Kollision
                If (center - contour(startingIndex)).Length < radius Then
                    Return True
                Else 'Ansonsten ist die gesamte Strecke außerhalb, dann gibt es keine Kollision
                    Continue For
                End If
            End If

            If cut1 IsNot Nothing AndAlso IsPointOnLine(contour(startingIndex), startToEndFromContor, startToEndFromContor.Length, cut1) Then
                Return True
            End If

            If cut2 IsNot Nothing AndAlso IsPointOnLine(contour(startingIndex), startToEndFromContor, startToEndFromContor.Length, cut2) Then
                Return True
            End If
        Next

        'Wenn der Mittelpunkt in der Kontur liegt, dann gibt es Kollision
        If PointInPolygon(center, contour) Then Return True

        Return False
    End Function

    ''' <summary>Kontrolliert, ob ein Punkt in einem Polygon liegt, indem vom Punkt aus nach rechts ein Strahl gelegt wird: Wenn der Strahl das Polygon genau einmal schneidet, dann liegt der Punkt im Polygon</summary>
    ''' <param name="point">Der zu testende Punkt</param>
    ''' <param name="polygon">Ein Array von Vektoren, erzeugt das Polygon</param>
    Public Shared Function PointInPolygon(ByVal point As Vector2D, ByVal polygon As Vector2D()) As Boolean
        ' This is the even-odd rule. A ray from the point towards +X toggles c at every edge it
        ' crosses, so the point is inside after an odd number of crossings, not only after exactly
        ' one. Points lying exactly on an edge may come out either way. An empty array gives
        ' False.
        Dim length As Integer = polygon.Count
        Dim c As Boolean = False
        Dim j As Integer = length - 1

        Dim i As Integer = 0
        Do While i < length
            ' j trails i, so the first edge tested is the closing edge from the last vertex back
            ' to the first. The straddle test, with one end above point.Y and the other not, also
            ' guarantees that the two Y values differ, so the division never hits zero. Example:
            ' square (0,0),(4,0),(4,4),(0,4) and point (1,1). Only the edge at x = 4 is crossed to
            ' the right, once, so the point is inside.
            If (((polygon(i).Y > point.Y) <> (polygon(j).Y > point.Y)) AndAlso (point.X < ((polygon(j).X - polygon(i).X) * (point.Y - polygon(i).Y) / (polygon(j).Y - polygon(i).Y) + polygon(i).X))) Then
                c = Not c
            End If

            j = i
            i += 1
        Loop
        Return c
    End Function

    Public Shared Function EvenDistributionBetWeenVectors(startVector As Vector2D, endVector As Vector2D, count As Integer) As List(Of Vector2D)
        Dim result As New List(Of Vector2D)

        ' Returns count points strictly between the two vectors, at fractions k/(count+1) for k =
        ' 1 to count; the ends themselves are excluded. Example: (0,0) to (4,0) with count 3 gives
        ' (1,0), (2,0) and (3,0). A count of 0 or less gives an empty list.
        For multiplicator As Integer = 1 To count
            Dim endVectorMultiplicator As Integer = multiplicator
            Dim startVectorMultiplicator As Integer = 0 + (count - multiplicator + 1)
            result.Add(1 / (endVectorMultiplicator + startVectorMultiplicator) * (startVectorMultiplicator * startVector + endVectorMultiplicator * endVector))
        Next

        Return result
    End Function

    ''' <summary>Kontrolliert, ob die gegebenen Vektoren kollinear sind
    ''' Vektoren sind kollinear, wenn sie auf einer gemeinsamen Linie liegen. Daher starten sie nicht unbedingt am selben Punkt, haben jedoch gleichen Winkel und gleiche Richtung
    ''' </summary>
    ''' <param name="vector1">Der erste zu testende Vektor</param>
    ''' <param name="vector2">Der zweite zu testende Vektor</param>
    Public Shared Function IsCollinearTo(vector1 As Vector2D, vector2 As Vector2D) As Boolean
        ' The determinant check also accepts opposite directions: (1,0) and (-1,0) pass. The bound
        ' of 0.001 is absolute and not scaled by length. For example, (1,0) and (1000,1) give 1
        ' and fail although they are only about 0.06 degrees apart, while very short vectors
        ' always pass. A zero vector passes with any vector.
        Dim eps As Double = 0.001
        'Die Vorgehensweise ist: Jeder Punkt auf einer Linie hat die gleiche Beziehung zueinander. Das heißt es gibt immer eine Zahlenbeziehung die, egal für welchen Punkt, auf den Wert x für Punkt 1 und x für Punkt 2 immer den Wert y ergibt. Wenn alle Punkte in einer Linie liegen, dann ergibt die Arbeit mit der Beziehung immer den selben Wert. (Trivial)
        'Eine von den Punkten unabhängige Arbeit mit Vektoren (die nicht am selben Punkt beginnen als kollinear gelten sollen) geht zum Beispiel mit der Determinante. Die Determinante von Zwei Vektoren darf nur 0 ergeben, wenn sie kollinear sind.
        'Man kann sich das Verfahren vorstellen, als gäbe es zwei Multiplikatoren für die beiden Vektoren, die mit x Skaliert werden müssen, damit die X und Y - Skalierung des ersten Vektors einmal ergibt, dass als Punktkoordinaten der einen Projektionsebene aufgefasst wird und einmal als Punktkoordinaten der anderen Projektionsebene: Wenn aus diesen beiden Punktkoordinaten einer Ebene die Determinante gebildet wird, dann kann ermittelt werden ob der Punkt genau zwischen Anfang und Ende des auf den Multiplizierten Vektor darstellbaren Vektors befindet.
        Return System.Math.Abs(vector1.X * vector2.Y - vector2.X * vector1.Y) < eps
    End Function

    ''' <summary>Kontrolliert, ob die gegebenen Vektoren parallel sind
    ''' Wenn die Vektoren kollinear sind, dann ist ihre Beziehung zueinander immer x. Eine Beziehung zwischen Vektoren ergibt sich aus ihrem Winkel zu einander. Man kann ableiten, dass bei zwei parallelen Vektoren die Cosinus-Relation immer 1 ergibt und sie somit immer das selbe Ergebnis für den Winkel liefern.
    ''' </summary>
    ''' <param name="vector1">Der erste zu testende Vektor</param>
    ''' <param name="vector2">Der zweite zu testende Vektor</param>
    Public Shared Function IsParallelTo(vector1 As Vector2D, vector2 As Vector2D) As Boolean
        Dim eps As Double = 0.001
        If Not IsCollinearTo(vector1, vector2) Then Return False
        ' Beyond collinearity, the dot product must equal |a||b| within 0.001, which holds only
        ' for equal directions. The tolerance is absolute, as in IsCollinearTo, and a zero vector
        ' passes.
        Dim dotProduct As Double = vector1 * vector2
        Dim cosinusDefinition As Double = vector1.Length * vector2.Length
        Return System.Math.Abs(dotProduct - cosinusDefinition) < eps
    End Function

    ''' <summary>Kontrolliert, ob die gegebenen Vektoren in entgegengesetzte Richtungen zeigen
    ''' Wenn die Vektoren kollinear sind, dann ist ihre Beziehung zueinander immer x. Eine Beziehung zwischen Vektoren ergibt sich aus ihrem Winkel zu einander. Man kann ableiten, dass bei zwei antiparallelen Vektoren die Cosinus-Relation immer -1 ergibt und sie somit immer den Wert für 180 Grad liefern.
    ''' </summary>
    ''' <param name="vector1">Der erste zu testende Vektor</param>
    ''' <param name="vector2">Der zweite zu testende Vektor</param>
    Public Shared Function IsAntiParallelTo(vector1 As Vector2D, vector2 As Vector2D) As Boolean
        Dim eps As Double = 0.001
        If Not IsCollinearTo(vector1, vector2) Then Return False
        ' Opposite directions: the dot product must equal -|a||b| within 0.001.
        Dim dotProduct As Double = vector1 * vector2
        Dim cosinusDefinition As Double = vector1.Length * vector2.Length
        Return System.Math.Abs(-dotProduct - cosinusDefinition) < eps
    End Function


    Public Shared Function IntersectionLineArc(startPointLine As Vector2D, endPointLine As Vector2D, centerPointArc As Vector2D, startPointArc As Vector2D, endPointArc As Vector2D, Optional isOnLine As Boolean = False) As Vector2D
        'Schnittpunkt mit der Linie suchen
        Dim cutPoint1 As Vector2D = Nothing
        Dim cutPoint2 As Vector2D = Nothing
        Dim lineDirection As Vector2D = endPointLine - startPointLine

        ' The arc radius is taken from startPointArc. IsPointOnArc below throws when endPointArc
        ' lies off that circle by more than 0.001.
        If Not IntersectionLineCircle(centerPointArc, (startPointArc - centerPointArc).Length, startPointLine, lineDirection, cutPoint1, cutPoint2) Then
            'Kein Schnittpunkt gefunden
            Return Nothing
        End If

        Dim cutPoint As Vector2D = Nothing
        ' A crossing is taken only if it lies ahead of startPointLine along lineDirection, and
        ' cutPoint1 is preferred. A crossing exactly at startPointLine gives a zero vector, which
        ' IsParallelTo accepts.
        If cutPoint1 IsNot Nothing AndAlso IsParallelTo(lineDirection, cutPoint1 - startPointLine) Then
            cutPoint = cutPoint1
        ElseIf cutPoint2 IsNot Nothing AndAlso IsParallelTo(lineDirection, cutPoint2 - startPointLine) Then
            cutPoint = cutPoint2
        End If

        'Punkt muss sowohl auf Bogen, als auch optional auf Linie sein
        If cutPoint IsNot Nothing AndAlso IsPointOnArc(centerPointArc, startPointArc, endPointArc, cutPoint) AndAlso (Not isOnLine Or IsPointOnLine(startPointLine, lineDirection, (endPointLine - startPointLine).Length, cutPoint)) Then
            Return cutPoint
        End If

        'Kein Schnittpunkt an der Strecke
        Return Nothing
    End Function

    ''' <summary>
    ''' p0 must lie strictly outside the circle. A point on the circle or inside it gives False,
    ''' with b1 and b2 left Nothing.
    ''' </summary>
    Public Shared Function TangentToCircle(ByVal p0 As Vector2D, ByVal m As Vector2D, r As Double, ByRef b1 As Vector2D, ByRef b2 As Vector2D) As Boolean

        b1 = Nothing
        b2 = Nothing

        'Check if P0 is outside of the circle (on the circle isn't tangential either)
        If Distance(p0, m) <= r Then Return False

        Dim px As Double = p0.X
        Dim py As Double = p0.Y
        Dim mx As Double = m.X
        Dim my As Double = m.Y

        Dim pp As Double = r ^ 2
        Dim pq As Double = px - mx
        Dim pr As Double = py - my

        If System.Math.Abs(pr) > 0.0001 Then
            ' The touching points B satisfy (B - m)·(p0 - m) = r², which is the polar line of p0.
            ' Solved for y, it reads y = pa*x + pb. Putting this into the circle gives x² + pc*x +
            ' pD = 0. b1 takes the + root, so its X is the larger.
            Dim pa As Double = -pq / pr
            Dim pb As Double = 1 / pr * (pq * mx + pr * my + pp)
            Dim pc As Double = (2 * (pa * pb - pa * my - mx)) / (1 + pa ^ 2)
            Dim pD As Double = (mx ^ 2 + (pb - my) ^ 2 - pp) / (1 + pa ^ 2)
            Dim Disk As Double = (pc / 2) ^ 2 - pD

            If System.Math.Round(Disk, 8) < 0 Then Return False

            b1 = New Vector2D
            b2 = New Vector2D
            b1.X = -(pc / 2) + System.Math.Sqrt(Disk)
            b1.Y = pa * b1.X + pb
            b2.X = -(pc / 2) - System.Math.Sqrt(Disk)
            b2.Y = pa * b2.X + pb

        Else
            'Umformen von Kreisgleichung in Strahlgleichung und anwenden des Satzes P0(x|y), E(Xe|Ye), B(Xb|Yb) un Kreismittelpunkt M
            '   bekannte größen Px, Mx, My, r, E(xe, ye)
            '   y = mx(x - Mx) + My

            'Wenn der Winkel so verläuft, dass es keine Tangente dafür gibt, dann muss die Berechnung abgebrochen werden
            If pq = 0 Then Return False

            ' When p0 is level with m within 0.0001, the polar line is vertical at x = mx + r²/(px
            ' - mx), and the circle gives y² + c*y + e = 0. Example: m = (0,0), r = 1, p0 = (2,0).
            ' Then d = 0.5 and f = 0.75, so the touching points are (0.5, ±0.866). b1 takes the
            ' larger Y.
            Dim c As Double = -(2 * my)
            Dim d As Double = (pp / pq) + mx
            Dim e As Double = d ^ 2 - 2 * d * mx + mx ^ 2 + my ^ 2 - pp
            Dim f As Double = (c / 2) ^ 2 - e

            'Keine Tangente möglich, wenn die Diskriminante negativ ist
            If System.Math.Round(f, 8) < 0 Then Return False

            b1 = New Vector2D
            b2 = New Vector2D
            b1.X = d
            b1.Y = -(c / 2) + System.Math.Sqrt(f)
            b2.X = d
            b2.Y = -(c / 2) - System.Math.Sqrt(f)
        End If

        'Funktioniert
        Return True
    End Function


    ''' <summary>
    ''' Berechnet die Tangenten von einem gegebenen Kreis von einem gegebenen Punkt aus mithilfe eines Vorsprunges, der angibt, welchen Abstand der Vorsprung nach der Tangente zum Ursprungspunkt im Winkel der Tangente haben soll, damit die Verbindungslinie von dort zum Ursprungspunkt genau tangential den Kreis tangiert.
    ''' </summary>
    ''' <param name="p0">Der Ursprungspunkt</param>
    ''' <param name="m">Der Mittelpunkt des Kreises</param>
    ''' <param name="r">Der Radius des Kreises</param>
    ''' <param name="protrusion">Der Vorsprung gibt an, um welche Distanz die Vektoren verlängert werden sollen</param>
    ''' <param name="b1">Der Vektor, der den ersten tangentialen Schnittpunkt angibt</param>
    ''' <param name="b2">Der Vektor, der den zweiten tangentialen Schnittpunkt angibt</param>
    ''' <returns>Boolean ob b1 und b2 zurückgegeben werdne können</returns>
    Public Shared Function TangentToCircle(ByVal p0 As Vector2D, ByVal m As Vector2D, r As Double, protrusion As Double, ByRef b1 As Vector2D, ByRef b2 As Vector2D) As Boolean
        ' Both tangents from p0 have the same length, so one extension serves both points. b1 and
        ' b2 are moved along the ray from p0 to that distance from p0. A positive protrusion lands
        ' beyond the touching point, a negative one short of it. Example: p0 = (2,0) and the unit
        ' circle at the origin give a tangent length of √3 ≈ 1.732; a protrusion of 1 puts both
        ' points 2.732 from p0. A total of 0 or less gives False with both points Nothing.
        If TangentToCircle(p0, m, r, b1, b2) Then

            'Anhand des Sinus-, bzw. Cosinus-, bzw. Tangenssatzes, trigonometrischer Funktionen und dem Vorsprunges kann nun eine Formel aufgestellt und gelöst werden, die angibt, um was der Vektor verlängert werden muss.
            Dim extension As Double = Distance(p0, b1) + protrusion

            'Wenn nicht genügend Vorsprung zur Verfügung steht muss ebenfalls abgebrochen werden
            If extension <= 0 Then
                b1 = Nothing
                b2 = Nothing
                Return False
            End If

            'Mithilfe des normalen TangentToCircle, bzw. der entstehenden Vektoren muss nun Trigonometrisch berechnet werden, wo der Vektor verlängert sein muss, sodass der Vektor im Punkt P0 beginnend über den Vorsprunges hinaus wieder auf der Tangente liegt. Dies kann mit der Multiplikation mit einer Zahl geschehen, da der Vektor in dem Vorsprung seine Länge nicht verändern darf. Jedoch muss der Vektor um ein Ausmaß multipliziert werden, sodass die errechnete Verlängerung zur Vektorlänge nun an der Tangente vorbeiführt. Da die Verlängerung auf der Tangente liegt, kann die Länge beispielsweise mithilfe der Einheitsvektoren berechnet werden.
            ' Weg vom Ursprung: Vektor auf Tangente -> Der Punkt in Distanz <extension> muss nach protrusion liegen
            ' b = b1 - p0 | die Verlängerung muss als f auftauchen

            b1 = GetPointOnLineWithDistance(p0, b1, extension)
            b2 = GetPointOnLineWithDistance(p0, b2, extension)
            Return True
        End If

        'Keine Tangente möglich
        Return False
    End Function

    ''' <summary>
    ''' Berechnet die Tangenten von einem gegebenen Rechteck von einem gegebenen Punkt aus.
    ''' </summary>
    ''' <param name="p0">Startpunkt des tangentialen Vektors</param>
    ''' <param name="x">x-Koordinate des ersten Eckpunktes</param>
    ''' <param name="y">y-Koordinate des ersten Eckpunktes</param>
    ''' <param name="width">Breite des Rechtecks</param>
    ''' <param name="height">Höhe des Rechtecks</param>
    ''' <param name="b1">Eckpunkt, der ein Maximaler Winkel zwischen (b1 - p0) und (b2 - 0) bildet</param>
    ''' <param name="b2">Eckpunkt, der ein Maximaler Winkel zwischen (b1 - p0) und (b2 - 0) bildet</param>
    ''' <returns>Boolean ob die Funktion ausgeführt wurde</returns>
    Public Shared Function TangentToRectangle(ByVal p0 As Vector2D, x As Double, y As Double, width As Double, height As Double, ByRef b1 As Vector2D, ByRef b2 As Vector2D) As Boolean
        ' Corners are numbered (x,y), (x+width,y), (x+width,y+height), (x,y+height), and the
        ' inside test takes width and height as non-negative. A p0 inside or on the border gives
        ' False. Otherwise b1 and b2 are the two corners seen from p0 under the largest angle, and
        ' b1 always has the lower corner index.
        b1 = Nothing
        b2 = Nothing

        'Eckpunkte
        Dim vectorArray(3) As Vector2D
        vectorArray(0) = New Vector2D(x, y)
        vectorArray(1) = New Vector2D(x + width, y)
        vectorArray(2) = New Vector2D(vectorArray(1).X, y + height)
        vectorArray(3) = New Vector2D(x, vectorArray(2).Y)

        'Der Startpunkt des Winkels ist 0 Grad
        Dim maxComplimentaryAngle As Double = 0
        If p0.X >= x And p0.X - x <= width And p0.Y >= y And p0.Y - y <= height Then
            'Wenn sich der Startpunkt innerhalb des Rechtecks befindet, kann keine Tangente erzeugt werden
            Return False
        Else
            'Die Überprüfung der größten Komplemenärwinkelkombination erfolgt iterativ, dabei kann mit jenem Winkel begonnen werden, der beim iteratischen Fortschreiten vor dem gerade überprüftem liegt (ansonsten würde es doppelt überprüft werden)
            For i As Integer = 0 To 3
                For j As Integer = i + 1 To 3
                    ' Ties within 0.0001 degrees occur when p0 is in line with an edge; the pair
                    ' with the smaller summed distance then wins. Example: rectangle 0,0,2,2 and
                    ' p0 = (-1,0). Corners (0,0) and (2,0) lie on one ray, and the pairs
                    ' (0,0)-(0,2) and (2,0)-(0,2) both reach 63.4°. (0,0)-(0,2) is kept because 1
                    ' + √5 < 3 + √5.
                    Dim currentComplimentaryAngle As Double = GetAngleBetweenTwoVectors(vectorArray(i) - p0, vectorArray(j) - p0)

                    'Da die Tangente durch einen Eckpunkt gehen muss, kann die Tangente dort hinausgezogen bzw. gedreht werden.
                    'In der Iteration soll der Winkel mit dem höchsten Komplimentärwinkelwert festgehalten werden und im anderen der zweite Eckpunkt dazu gespeichert werden.
                    If currentComplimentaryAngle > maxComplimentaryAngle Then
                        maxComplimentaryAngle = currentComplimentaryAngle
                        b1 = vectorArray(i)
                        b2 = vectorArray(j)
                    ElseIf System.Math.Abs(currentComplimentaryAngle - maxComplimentaryAngle) < 0.0001 AndAlso (b1 IsNot Nothing And b2 IsNot Nothing) AndAlso (b1 - p0).Length + (b2 - p0).Length > (vectorArray(i) - p0).Length + (vectorArray(j) - p0).Length Then
                        'Bei größeren Deckungen muss der Winkel mit der geringsten Distanz zum Vergleichspunkt genommen werden, um zuverlässig herauszufinden, welche Punkte Tangential sind, wenn der Vergleichspunkt in der Nähe oder innerhalb der Kontur liegt
                        b1 = vectorArray(i)
                        b2 = vectorArray(j)
                    End If
                Next j
            Next i
        End If

        Return True
    End Function


    ''' <summary>
    ''' Berechnet die Tangenten von einem gegebenen Rechteck von einem gegebenen Punkt aus mithilfe eines Vorsprunges, der angibt, welchen Abstand der Vorsprung nach der Tangente zum Ursprungspunkt im Winkel der Tangente haben soll, damit die Verbindungslinie von dort zum Ursprungspunkt genau tangential den Kreis tangiert.
    ''' </summary>
    ''' <param name="p0">Startpunkt des tangentialen Vektors</param>
    ''' <param name="x">x-Koordinate des ersten Eckpunktes</param>
    ''' <param name="y">y-Koordinate des ersten Eckpunktes</param>
    ''' <param name="width">Breite des Rechtecks</param>
    ''' <param name="height">Höhe des Rechtecks</param>
    ''' <param name="protrusion">Vorsprung</param>
    ''' <param name="b1">Eckpunkt, der ein Maximaler Winkel zwischen (b1 - p0) und (b2 - 0) bildet</param>
    ''' <param name="b2">Eckpunkt, der ein Maximaler Winkel zwischen (b1 - p0) und (b2 - 0) bildet</param>
    ''' <returns>Boolean ob die Funktion ausgeführt wurde</returns>
    Public Shared Function TangentToRectangle(ByVal p0 As Vector2D, x As Double, y As Double, width As Double, height As Double, protrusion As Double, ByRef b1 As Vector2D, ByRef b2 As Vector2D) As Boolean

        ' Both corners are moved along their rays from p0 to one common distance: the farther
        ' corner's distance plus protrusion. The nearer corner therefore goes further past itself.
        ' Example: distances 1 and √5 ≈ 2.236 with protrusion 1 put both points 3.236 from p0. A
        ' total of 0 or less gives False with both points Nothing.
        If TangentToRectangle(p0, x, y, width, height, b1, b2) Then
            'Die Verlängerung kann nur so groß sein, wie der größte möglich Winkel, der als Vektor ausgedrückt werden kann als Weg-vom-Ursprung Vektor
            ' Der Vektor der von P0 weg zeigt bis ans Ende des Rechtsecks muss sich umso viel verlängern, bis das Ende um den Vorsprung wegliegt
            'Um berechnen zu können, ob die Verlängerung eines von beiden Vektoren auf die Vektorkrümmung zutrifft, damit es Tangential ist muss der Eckpunkt kontrolliert werden, 
            'ob die fängerlogik bewältigt werden kann überprüft werden welcher Vektor größern ist


            ' WICHTIG!!! --- Da es Eckpunkte gibt die zu zweien Tangential sind, so macht der Vorsprung zu diesem Punkt keinen Sinn. Somit wird bei zwei Punkten nur der größere der Verlängerungen angenommen.
            Dim extension As Double = System.Math.Max(Distance(p0, b1), Distance(p0, b2)) + protrusion

            'Wenn nicht genügend Vorsprung zur Verfügung steht muss ebenfalls abgebrochen werden
            If extension <= 0 Then
                b1 = Nothing
                b2 = Nothing
                Return False
            End If

            b1 = GetPointOnLineWithDistance(p0, b1, extension)
            b2 = GetPointOnLineWithDistance(p0, b2, extension)
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Entfernt von einem beliebigen Bogen den linken Teil links der trimLine
    ''' </summary>
    ''' <param name="centerVector">Der Mittelpunkt des Bogens</param>
    ''' <param name="startVector">Der Startpunkt des Bogens</param>
    ''' <param name="endVector">Der Endpunkt des Bogens</param>
    ''' <param name="trimLineStartVector">Startpunkt begrenzende Linie</param>
    ''' <param name="trimLineDirection">Richtung der Begrenzungslinie</param>
    ''' <param name="newArcVectors">Array von Vektoren, in das die neuen Punkte des Bogens gespeichert werden sollen. (Vorsicht: Das Array wird nicht mit überschüssigen 0-Zuweisungen der Indizes wieder zurückgegeben!)</param>
    ''' <returns>Funktionsausführung erfolgreich?</returns>
    Public Shared Function ArcTrimLeft(ByVal centerVector As Vector2D, ByVal startVector As Vector2D, ByVal endVector As Vector2D, ByVal trimLineStartVector As Vector2D, ByVal trimLineDirection As Vector2D, ByRef newArcVectors As Vector2D()) As Boolean
        ' Without OrDelete, isDelete is False, so an arc lying wholly in the removed region
        ' returns False, the same result as an unchanged arc. A trim line length of -1 means
        ' unbounded. newArcVectors must already hold four elements.
        Return ArcTrim(centerVector, startVector, endVector, trimLineStartVector, trimLineDirection, -1, newArcVectors, True, False)
    End Function

    ''' <summary>
    ''' Entfernt von einem beliebigen Bogen den linken Teil links der trimLine bis zu einer Länge
    ''' </summary>
    ''' <param name="centerVector">Der Mittelpunkt des Bogens</param>
    ''' <param name="startVector">Der Startpunkt des Bogens</param>
    ''' <param name="endVector">Der Endpunkt des Bogens</param>
    ''' <param name="trimLineStartVector">Startpunkt begrenzende Linie</param>
    ''' <param name="trimLineDirection">Richtung der Begrenzungslinie</param>
    ''' <param name="trimLineLength">Falls die Linie eine Länge besitzt, dann kann diese angegeben werden, um zu prüfen, ob der Punkt auch auf der Strecke liegt (die Länge kann auch negativ sein für eine Gegenrichtungsstrecke) (Optional wenn -1, dann gibt es eine unendliche Gerade als Linie)</param>
    ''' <param name="newArcVectors">Array von Vektoren, in das die neuen Punkte des Bogens gespeichert werden sollen. (Vorsicht: Das Array wird nicht mit überschüssigen 0-Zuweisungen der Indizes wieder zurückgegeben!)</param>
    ''' <returns>Funktionsausführung erfolgreich?</returns>
    Public Shared Function ArcTrimLeft(ByVal centerVector As Vector2D, ByVal startVector As Vector2D, ByVal endVector As Vector2D, ByVal trimLineStartVector As Vector2D, ByVal trimLineDirection As Vector2D, ByVal trimLineLength As Double, ByRef newArcVectors As Vector2D()) As Boolean
        Return ArcTrim(centerVector, startVector, endVector, trimLineStartVector, trimLineDirection, trimLineLength, newArcVectors, True, False)
    End Function

    ''' <summary>
    ''' Entfernt, wenn gegben, den linken Teil links der trimLine von einem beliebigen Bogen und löscht den Bogen, wenn nenötgit
    ''' </summary>
    ''' <param name="centerVector">Der Mittelpunkt des Bogens</param>
    ''' <param name="startVector">Der Startpunkt des Bogens</param>
    ''' <param name="endVector">Der Endpunkt des Bogens</param>
    ''' <param name="trimLineStartVector">Startpunkt begrenzende Linie</param>
    ''' <param name="trimLineDirection">Richtung der Begrenzungslinie</param>
    ''' <param name="newArcVectors">Array von Vektoren, in das die neuen Punkte des Bogens zu speichern sind (löscht bei leeren Werten das Objekt)</param>
    ''' <returns>Funktionsausführung erfolgreich?</returns>
    Public Shared Function ArcTrimLeftOrDelete(ByVal centerVector As Vector2D, ByVal startVector As Vector2D, ByVal endVector As Vector2D, ByVal trimLineStartVector As Vector2D, ByVal trimLineDirection As Vector2D, ByRef newArcVectors As Vector2D()) As Boolean
        Return ArcTrim(centerVector, startVector, endVector, trimLineStartVector, trimLineDirection, -1, newArcVectors, True, True)
    End Function


    ''' <summary>
    ''' Entfernt, wenn gegben, den linken Teil links der trimLine bis zu einer Länge von einem beliebigen Bogen und löscht den Bogen, wenn nötig
    ''' </summary>
    ''' <param name="centerVector">Der Mittelpunkt des Bogens</param>
    ''' <param name="startVector">Der Startpunkt des Bogens</param>
    ''' <param name="endVector">Der Endpunkt des Bogens</param>
    ''' <param name="trimLineStartVector">Startpunkt begrenzende Linie</param>
    ''' <param name="trimLineDirection">Richtung der Begrenzungslinie</param>
    ''' <param name="trimLineLength">Falls die Linie eine Länge besitzt, dann kann diese angegeben werden, um zu prüfen, ob der Punkt auch auf der Strecke liegt (die Länge kann auch negativ sein für eine Gegenrichtungsstrecke) (Optional wenn -1, dann gibt es eine unendliche Gerade als Linie)</param>
    ''' <param name="newArcVectors">Array von Vektoren, in das die neuen Punkte des Bogens zu speichern sind (löscht bei leeren Werten das Objekt)</param>
    ''' <returns>Funktionsausführung erfolgreich?</returns>
    Public Shared Function ArcTrimLeftOrDelete(ByVal centerVector As Vector2D, ByVal startVector As Vector2D, ByVal endVector As Vector2D, ByVal trimLineStartVector As Vector2D, ByVal trimLineDirection As Vector2D, ByVal trimLineLength As Double, ByRef newArcVectors As Vector2D()) As Boolean
        Return ArcTrim(centerVector, startVector, endVector, trimLineStartVector, trimLineDirection, trimLineLength, newArcVectors, True, True)
    End Function


    ''' <summary>
    ''' Entfernt von einem beliebigen Bogen den rechten Teil rechts der trimLine
    ''' </summary>
    ''' <param name="centerVector">Der Mittelpunkt des Bogens</param>
    ''' <param name="startVector">Der Startpunkt des Bogens</param>
    ''' <param name="endVector">Der Endpunkt des Bogens</param>
    ''' <param name="trimLineStartVector">Startpunkt begrenzende Linie</param>
    ''' <param name="trimLineDirection">Richtung der Begrenzungslinie</param>
    ''' <param name="newArcVectors">Array von Vektoren, in das die neuen Punkte des Bogens zu speichern sind</param>
    ''' <returns>Funktionsausführung erfolgreich?</returns>
    Public Shared Function ArcTrimRight(ByVal centerVector As Vector2D, ByVal startVector As Vector2D, ByVal endVector As Vector2D, ByVal trimLineStartVector As Vector2D, ByVal trimLineDirection As Vector2D, ByRef newArcVectors As Vector2D()) As Boolean
        Return ArcTrim(centerVector, startVector, endVector, trimLineStartVector, trimLineDirection, -1, newArcVectors, False, False)
    End Function

    ''' <summary>
    ''' Entfernt von einem beliebigen Bogen den rechten Teil rechts der trimLine bis zu einer Länge
    ''' </summary>
    ''' <param name="centerVector">Der Mittelpunkt des Bogens</param>
    ''' <param name="startVector">Der Startpunkt des Bogens</param>
    ''' <param name="endVector">Der Endpunkt des Bogens</param>
    ''' <param name="trimLineStartVector">Startpunkt begrenzende Linie</param>
    ''' <param name="trimLineDirection">Richtung der Begrenzungslinie</param>
    ''' <param name="trimLineLength">Falls die Linie eine Länge besitzt, dann kann diese angegeben werden, um zu prüfen, ob der Punkt auch auf der Strecke liegt (die Länge kann auch negativ sein für eine Gegenrichtungsstrecke) (Optional wenn -1, dann gibt es eine unendliche Gerade als Linie)</param>
    ''' <param name="newArcVectors">Array von Vektoren, in das die neuen Punkte des Bogens zu speichern sind</param>
    ''' <returns>Funktionsausführung erfolgreich?</returns>
    Public Shared Function ArcTrimRight(ByVal centerVector As Vector2D, ByVal startVector As Vector2D, ByVal endVector As Vector2D, ByVal trimLineStartVector As Vector2D, ByVal trimLineDirection As Vector2D, ByVal trimLineLength As Double, ByRef newArcVectors As Vector2D()) As Boolean
        Return ArcTrim(centerVector, startVector, endVector, trimLineStartVector, trimLineDirection, trimLineLength, newArcVectors, False, False)
    End Function


    ''' <summary>
    ''' Entfernt, wenn gegben, den rechten Teil rechts der trimLine von einem beliebigen Bogen der Bogen wird bei leeren Werten in newArcVectors gelöscht
    ''' </summary>
    ''' <param name="centerVector">Der Mittelpunkt des Bogens</param>
    ''' <param name="startVector">Der Startpunkt des Bogens</param>
    ''' <param name="endVector">Der Endpunkt des Bogens</param>
    ''' <param name="trimLineStartVector">Startpunkt begrenzende Linie</param>
    ''' <param name="trimLineDirection">Richtung der Begrenzungslinie</param>
    ''' <param name="newArcVectors">Array von Vektoren, in das die neuen Punkte des Bogens zu speichern sind</param>
    ''' <returns>Funktionsausführung erfolgreich?</returns>
    Public Shared Function ArcTrimRightOrDelete(ByVal centerVector As Vector2D, ByVal startVector As Vector2D, ByVal endVector As Vector2D, ByVal trimLineStartVector As Vector2D, ByVal trimLineDirection As Vector2D, ByRef newArcVectors As Vector2D()) As Boolean
        Return ArcTrim(centerVector, startVector, endVector, trimLineStartVector, trimLineDirection, -1, newArcVectors, False, True)
    End Function

    ''' <summary>
    ''' Entfernt, wenn gegben, den rechten Teil rechts der trimLine bis zu einer Länge von einem beliebigen Bogen der Bogen wird bei leeren Werten in newArcVectors gelöscht
    ''' </summary>
    ''' <param name="centerVector">Der Mittelpunkt des Bogens</param>
    ''' <param name="startVector">Der Startpunkt des Bogens</param>
    ''' <param name="endVector">Der Endpunkt des Bogens</param>
    ''' <param name="trimLineStartVector">Startpunkt begrenzende Linie</param>
    ''' <param name="trimLineDirection">Richtung der Begrenzungslinie</param>
    ''' <param name="trimLineLength">Falls die Linie eine Länge besitzt, dann kann diese angegeben werden, um zu prüfen, ob der Punkt auch auf der Strecke liegt (die Länge kann auch negativ sein für eine Gegenrichtungsstrecke) (Optional wenn -1, dann gibt es eine unendliche Gerade als Linie)</param>
    ''' <param name="newArcVectors">Array von Vektoren, in das die neuen Punkte des Bogens zu speichern sind</param>
    ''' <returns>Funktionsausführung erfolgreich?</returns>
    Public Shared Function ArcTrimRightOrDelete(ByVal centerVector As Vector2D, ByVal startVector As Vector2D, ByVal endVector As Vector2D, ByVal trimLineStartVector As Vector2D, ByVal trimLineDirection As Vector2D, ByVal trimLineLength As Double, ByRef newArcVectors As Vector2D()) As Boolean
        Return ArcTrim(centerVector, startVector, endVector, trimLineStartVector, trimLineDirection, trimLineLength, newArcVectors, False, True)
    End Function


    ''' <summary>
    ''' Entfernt, wenn gegeben, den Teil von einem beliebigen Bogen zwischen den trimLines: Links und Rechts der ersten trimLine und links der zweiten trimLine
    ''' </summary>
    ''' <param name="centerVector">Der Mittelpunkt des Bogens</param>
    ''' <param name="startVector">Der Startpunkt des Bogens</param>
    ''' <param name="endVector">Der Endpunkt des Bogens</param>
    ''' <param name="trimLine1StartVector">Startpunkt erster begrenzender Linie</param>
    ''' <param name="trimLine1Direction">Richtung der ersten Begrenzungslinie</param>
    ''' <param name="trimLine2StartVector">Startpunkt zweiter begrenzender Linie</param>
    ''' <param name="trimLine2Direction">Richtung der zweiten Begrenzungslinie</param>
    ''' <param name="newArcVectors">Array von Vektoren, in das die neuen Punkte des Bogens zu speichern sind</param>
    ''' <returns>Funktionsausführung erfolgreich?</returns>
    ''' <remarks>
    ''' In das erste Element des Arrays <paramref name="newArcVectors"/> soll der Startvektor des Bogens gespeichert werden, in das zweite der Endvektor. Wenn der Bogen in zwei zerfällt, dann soll im dritten der Startvektor des zweiten Bogens gespeichert werden, in das vierte Element, der Endvektor des zweiten Bogens
    ''' </remarks>
    Public Shared Function ArcTrimMid(centerVector As Vector2D, startVector As Vector2D, endVector As Vector2D, trimLine1StartVector As Vector2D, trimLine1Direction As Vector2D, trimLine2StartVector As Vector2D, trimLine2Direction As Vector2D, ByRef newArcVectors As Vector2D()) As Boolean
        ' All ArcTrimMid overloads write six slots, so newArcVectors must hold at least six
        ' elements.
        Return ArcTrimMid(centerVector, startVector, endVector, trimLine1StartVector, trimLine1Direction, -1, trimLine2StartVector, trimLine2Direction, -1, newArcVectors, False)
    End Function

    ''' <summary>
    ''' Entfernt, wenn gegeben, den Teil von einem beliebigen Bogen zwischen den trimLines: Links und Rechts der ersten trimLine und links der zweiten trimLine, wobei die Länge beliebig ist
    ''' </summary>
    ''' <param name="centerVector">Der Mittelpunkt des Bogens</param>
    ''' <param name="startVector">Der Startpunkt des Bogens</param>
    ''' <param name="endVector">Der Endpunkt des Bogens</param>
    ''' <param name="trimLine1StartVector">Startpunkt erster begrenzender Linie</param>
    ''' <param name="trimLine1Direction">Richtung der ersten Begrenzungslinie</param>
    ''' <param name="trimLine1Length">Falls die erste Linie eine Länge besitzt, dann kann diese angegeben werden, um zu prüfen, ob der Punkt auch auf der Strecke liegt (die Länge kann auch negativ sein für eine Gegenrichtungsstrecke) (Optional wenn -1, dann gibt es eine unendliche Gerade als Linie)</param>
    ''' <param name="trimLine2StartVector">Startpunkt zweiter begrenzender Linie</param>
    ''' <param name="trimLine2Direction">Richtung der zweiten Begrenzungslinie</param>
    ''' <param name="trimLine2Length">Falls die zweite Linie eine Länge besitzt, dann kann diese angegeben werden, um zu prüfen, ob der Punkt auch auf der Strecke liegt (die Länge kann auch negativ sein für eine Gegenrichtungsstrecke) (Optional wenn -1, dann gibt es eine unendliche Gerade als Linie)</param>
    ''' <param name="newArcVectors">Array von Vektoren, in das die neuen Punkte des Bogens zu speichern sind</param>
    ''' <returns>Funktionsausführung erfolgreich?</returns>
    ''' <remarks>
    ''' In das erste Element des Arrays <paramref name="newArcVectors"/> soll der Startvektor des Bogens gespeichert werden, in das zweite der Endvektor. Wenn der Bogen in zwei zerfällt, dann soll im dritten der Startvektor des zweiten Bogens gespeichert werden, in das vierte Element, der Endvektor des zweiten Bogens
    ''' </remarks>
    Public Shared Function ArcTrimMid(centerVector As Vector2D, startVector As Vector2D, endVector As Vector2D, trimLine1StartVector As Vector2D, trimLine1Direction As Vector2D, trimLine1Length As Double, trimLine2StartVector As Vector2D, trimLine2Direction As Vector2D, trimLine2Length As Double, ByRef newArcVectors As Vector2D()) As Boolean
        Return ArcTrimMid(centerVector, startVector, endVector, trimLine1StartVector, trimLine1Direction, trimLine1Length, trimLine2StartVector, trimLine2Direction, trimLine2Length, newArcVectors, False)
    End Function


    ''' <summary>
    ''' Entfernt, wenn gegeben, den Teil von einem beliebigen Bogen zwischen den trimLines: Links und Rechts der ersten trimLine und links der zweiten trimLine und löscht den Bogen, wenn nötig
    ''' </summary>
    ''' <param name="centerVector">Der Mittelpunkt des Bogens</param>
    ''' <param name="startVector">Der Startpunkt des Bogens</param>
    ''' <param name="endVector">Der Endpunkt des Bogens</param>
    ''' <param name="trimLine1StartVector">Startpunkt erster begrenzender Linie</param>
    ''' <param name="trimLine1Direction">Richtung der ersten Begrenzungslinie</param>
    ''' <param name="trimLine2StartVector">Startpunkt zweiter begrenzender Linie</param>
    ''' <param name="trimLine2Direction">Richtung der zweiten Begrenzungslinie</param>
    ''' <param name="newArcVectors">Array von Vektoren, in das die neuen Punkte des Bogens  zu speichern sind (bei leeren Werten wird das Objekt gelöscht)</param>
    ''' <returns>Funktionsausführung erfolgreich?</returns>
    ''' <remarks>
    ''' In das erste Element des Arrays <paramref name="newArcVectors"/> soll der Startvektor des Bogens gespeichert werden, in das zweite der Endvektor. Wenn der Bogen in zwei zerfällt, dann soll im dritten der Startvektor des zweiten Bogens gespeichert werden, in das vierte Element, der Endvektor des zweiten Bogens
    ''' </remarks>
    Public Shared Function ArcTrimMidOrDelete(centerVector As Vector2D, startVector As Vector2D, endVector As Vector2D, trimLine1StartVector As Vector2D, trimLine1Direction As Vector2D, trimLine2StartVector As Vector2D, trimLine2Direction As Vector2D, ByRef newArcVectors As Vector2D()) As Boolean
        Return ArcTrimMid(centerVector, startVector, endVector, trimLine1StartVector, trimLine1Direction, -1, trimLine2StartVector, trimLine2Direction, -1, newArcVectors, True)
    End Function


    ''' <summary>
    ''' Entfernt, wenn gegeben, den Teil von einem beliebigen Bogen zwischen den trimLines: Links und Rechts der ersten trimLine und links der zweiten trimLine und löscht den Bogen, wenn nötig
    ''' </summary>
    ''' <param name="centerVector">Der Mittelpunkt des Bogens</param>
    ''' <param name="startVector">Der Startpunkt des Bogens</param>
    ''' <param name="endVector">Der Endpunkt des Bogens</param>
    ''' <param name="trimLine1StartVector">Startpunkt erster begrenzender Linie</param>
    ''' <param name="trimLine1Direction">Richtung der ersten Begrenzungslinie</param>
    ''' <param name="trimLine1Length">Falls die erste Linie eine Länge besitzt, dann kann diese angegeben werden, um zu prüfen, ob der Punkt auch auf der Strecke liegt (die Länge kann auch negativ sein für eine Gegenrichtungsstrecke) (Optional wenn -1, dann gibt es eine unendliche Gerade als Linie)</param>
    ''' <param name="trimLine2StartVector">Startpunkt zweiter begrenzender Linie</param>
    ''' <param name="trimLine2Direction">Richtung der zweiten Begrenzungslinie</param>
    ''' <param name="trimLine2Length">Falls die zweite Linie eine Länge besitzt, dann kann diese angegeben werden, um zu prüfen, ob der Punkt auch auf der Strecke liegt (die Länge kann auch negativ sein für eine Gegenrichtungsstrecke) (Optional wenn -1, dann gibt es eine unendliche Gerade als Linie)</param>
    ''' <param name="newArcVectors">Array von Vektoren, in das die neuen Punkte des Bogens  zu speichern sind (bei leeren Werten wird das Objekt gelöscht)</param>
    ''' <returns>Funktionsausführung erfolgreich?</returns>
    ''' <remarks>
    ''' In das erste Element des Arrays <paramref name="newArcVectors"/> soll der Startvektor des Bogens gespeichert werden, in das zweite der Endvektor. Wenn der Bogen in zwei zerfällt, dann soll im dritten der Startvektor des zweiten Bogens gespeichert werden, in das vierte Element, der Endvektor des zweiten Bogens
    ''' </remarks>
    Public Shared Function ArcTrimMidOrDelete(centerVector As Vector2D, startVector As Vector2D, endVector As Vector2D, trimLine1StartVector As Vector2D, trimLine1Direction As Vector2D, trimLine1Length As Double, trimLine2StartVector As Vector2D, trimLine2Direction As Vector2D, trimLine2Length As Double, ByRef newArcVectors As Vector2D()) As Boolean
        Return ArcTrimMid(centerVector, startVector, endVector, trimLine1StartVector, trimLine1Direction, trimLine1Length, trimLine2StartVector, trimLine2Direction, trimLine2Length, newArcVectors, True)
    End Function


    ''' <summary>
    ''' The arc runs from startVector to endVector in the direction of increasing angle, and its
    ''' radius is taken from startVector. There are three outcomes. True with newArcVectors(0) set
    ''' means the arc is replaced by the pieces written there: one arc in slots 0-1 and possibly a
    ''' second in slots 2-3. True with all four slots Nothing means the whole arc lies in the
    ''' removed region and isDelete asked for removal. False means the arc stays unchanged.
    ''' newArcVectors must already hold at least four elements, because indices 0 to 3 are written
    ''' and the array is never resized. When isLeftElseRight is False, the removed side is the one
    ''' IsPointOnRightSide reports True for; when it is True, the removed side is the opposite one.
    ''' </summary>
    Private Shared Function ArcTrim(ByVal centerVector As Vector2D, ByVal startVector As Vector2D, ByVal endVector As Vector2D, ByVal trimLineStartVector As Vector2D, ByVal trimLineDirection As Vector2D, ByVal trimLineLength As Double, ByRef newArcVectors As Vector2D(), ByVal isLeftElseRight As Boolean, ByVal isDelete As Boolean) As Boolean

        ' All four slots are cleared first, so every early return leaves Nothing in them. Callers
        ' such as ArcTrimMid read Nothing in slot 0 as "no new pieces".
        newArcVectors(0) = Nothing
        newArcVectors(1) = Nothing
        newArcVectors(2) = Nothing
        newArcVectors(3) = Nothing

        'Hilfsdaten zum Bogen
        Dim arcRadius As Double = (startVector - centerVector).Length

        'Hilfslinie zur Position von Punkten relativ zur TrimLinie
        Dim tmpTrimLinePoint As Vector2D = trimLineStartVector + trimLineDirection
        'Hilfslinie zur positionierung der trimLine relativ zum Mittelpunkt des Bogens
        Dim tmpMiddleArcAndTrimLineDirection As Vector2D = GetPlumbPointOnLine(trimLineStartVector, tmpTrimLinePoint, centerVector)

        'Abkürzung
        If (centerVector - tmpMiddleArcAndTrimLineDirection).Length >= arcRadius - 0.0001 Then
            'Bogen muss komplett auf der gewünschten Seite der trimLine liegen, damit er nicht verändert wird
            '   Bogen muss links oder rechts liegen (kann nicht auf der Linie sein)

            If (IsPointOnRightSide(trimLineStartVector, tmpTrimLinePoint, centerVector) And Not isLeftElseRight) OrElse (Not IsPointOnRightSide(trimLineStartVector, tmpTrimLinePoint, centerVector) And isLeftElseRight) Then
                'Der Bogen liegt komplett in dem zu löschenden Bereich -> Löschung erforderlich?
                Return isDelete
            End If

            'Der Bogen liegt nicht im zu löschenden Bereich
            Return False
        End If

        'Check für Trimming
        'Für die Trimmung müssen die Schnittpunkte der trimLine mit dem Kreis bestimmt werden
        Dim lineCut1 As Vector2D = Nothing, lineCut2 As Vector2D = Nothing
        ' The early exit above handles every trim line whose distance from the centre is at least
        ' arcRadius - 0.0001. Such a line leaves the arc wholly on one side, and the centre's side
        ' decides removal. Past that exit the trim line runs through the circle, and the code
        ' below reads both lineCut1 and lineCut2.
        If Not IntersectionLineCircle(centerVector, arcRadius, trimLineStartVector, trimLineDirection, lineCut1, lineCut2) Then Throw New Exception("No intersections with the circle found!")

        'Winkelhalbierende zwischen dem Start- und dem Endpunkt des Bogens bestimmen
        Dim halfAngleBetweenStartAndEndArc As Vector2D = BisectorsOfAnAngle(startVector - centerVector, endVector - centerVector)
        If halfAngleBetweenStartAndEndArc.Length < 0.001 Then Throw New Exception("No angle bisector found!")

        ' Normalising and then scaling by the radius puts the bisector point on the circle itself.
        ' IsPointInArc needs this for its betweenPoint, because it rejects test points farther
        ' from the centre than that point.
        halfAngleBetweenStartAndEndArc.Normalize()
        halfAngleBetweenStartAndEndArc *= arcRadius

        ' Both angles are taken Mod 360, and the end angle is raised by 360 when it falls below
        ' the start. After that, endAngleArcInDeg - startAngleArcInDeg is the span of the arc in
        ' 0..360. Example: start 300 and end 30 become 300 and 390, a span of 90.
        Dim startAngleArcInDeg As Double = (startVector - centerVector).Angle Mod 360
        Dim endAngleArcInDeg As Double = (endVector - centerVector).Angle Mod 360

        If endAngleArcInDeg < startAngleArcInDeg Then endAngleArcInDeg += 360
        ' The sum of two unit vectors points into the shorter of the two arcs between start and
        ' end. It is flipped when the span in the direction of increasing angle exceeds 180
        ' degrees, so it always points into the arc that is meant. Example: start 0°, end 270°.
        ' The sum (1,0)+(0,-1) points to 315°, the span of 270 is above 180, so it becomes 135°,
        ' which is halfway along the arc. The span is rounded to 3 places before the compare.
        If System.Math.Round(System.Math.Abs(endAngleArcInDeg - startAngleArcInDeg), 3) > 180 Then halfAngleBetweenStartAndEndArc.Negate()

        'Wenn eine Winkelhalbierende des Start- und Endwinkels auf derselben Seite wie der Startwinkel ist , dann ist sie um 180 Grad falsch gedreht (oder um größere Winkel-180-Grad-Messungen)
        'Wenn der Endwinkel kleiner als der Startwinkel ist, dann kann sie erst Recht nicht stimmen und muss gedreht sein, es kann aber für die Winkel kein Vektor angegeben werden, da es nur um die Richtung geht.
        'E:0;     S:90; W: 100 -> +180 Grad ist Falsch
        'Wenn in negative Richtung gedreht werden muss
        halfAngleBetweenStartAndEndArc = centerVector + halfAngleBetweenStartAndEndArc

        '   'Abklärung ob die Schnittpunkte auf dem Fragmentbogen sind
        Dim isIntersection1OnArc As Boolean = IsPointInArc(centerVector, startVector, halfAngleBetweenStartAndEndArc, endVector, lineCut1) AndAlso ((startVector - lineCut1).Length > 0.0001 And (endVector - lineCut1).Length > 0.0001)
        ' A crossing counts as trimming the arc only if it lies inside the arc and more than
        ' 0.0001 away from both arc endpoints. A trim line passing exactly through an arc end
        ' therefore leaves the arc whole, and such input goes through the no-trim branch.
        Dim isIntersection2OnArc As Boolean = IsPointInArc(centerVector, startVector, halfAngleBetweenStartAndEndArc, endVector, lineCut2) AndAlso ((startVector - lineCut2).Length > 0.0001 And (endVector - lineCut2).Length > 0.0001)
        'Abklärung ob die Punkte links der trimLine sind -> ob sie von deren Seite auch wirklich abgeschnitten wird

        Dim isStartPointInTrimRange As Boolean = IsPointOnRightSide(trimLineStartVector, tmpTrimLinePoint, startVector)
        Dim isEndPointInTrimRange As Boolean = IsPointOnRightSide(trimLineStartVector, tmpTrimLinePoint, endVector)

        'Prüfen ob es eine Trimmung gibt
        If Not (isIntersection1OnArc OrElse isIntersection2OnArc) Then
            'Keine Trimmung

            'Prüfen ob der Bogen in der Löschfilter liegt
            If (Not isStartPointInTrimRange And isLeftElseRight) OrElse ((isStartPointInTrimRange And Not isLeftElseRight) AndAlso ((startVector - lineCut1).Length > 0.0001 And (startVector - lineCut2).Length > 0.0001)) Then
                'Der Bogen liegt komplett in dem zu löschenden Bereich -> Löschung erforderlich?
                Return isDelete
            End If

            'Der Bogen liegt nicht im zu löschenden Bereich
            Return False
        ElseIf isIntersection1OnArc = isIntersection2OnArc Then
            'Zweimal trimmung 1x ist links von der Geraden geschnitten 1x rechts 
            '    Entweder Startpunkt und Endpunkt sind im starken Winkelbereich und die trimLine geht durch ihn durch und schneidet ihn
            '   Oder Startpunkt und Endpunkt sind NICHT im Winkelbereich und 2 Teile des Bogens sind vorhanden und zwar neben dem Schnittwinkelbereich

            '   Wenn nur ein Teil des Bogens neben dem Schnitt, welcher also im Winkel des trimLineWinkels ist gelöscht werden soll
            '       dann darf nur ein Teil angezeigt werden

            'Auf einen etwaigen Fehler prüfen

            If trimLineLength > 0 Then
                ' Here both crossings lie on the arc. With a positive trimLineLength, the two
                ' flags are recomputed to mean "on the trim segment" instead. If the segment
                ' reaches neither crossing, the arc stays unchanged. A length of 0 or below skips
                ' this check.
                isIntersection1OnArc = IsPointOnLine(trimLineStartVector, trimLineDirection, trimLineLength, lineCut1)
                isIntersection2OnArc = IsPointOnLine(trimLineStartVector, trimLineDirection, trimLineLength, lineCut2)
                If Not (isIntersection1OnArc) And Not (isIntersection2OnArc) Then Return False
            End If


            'Welcher Winkel zwischen Startwinkel und Endwinkel ist größer in Grad um heraus zu finden wo der
            '   Bogen geschnitten sein muss und wo nicht
            Dim angleLine1Intersection As Double = (((lineCut1 - centerVector).Angle Mod 360) - startAngleArcInDeg + 360) Mod 360
            ' Each crossing's angle is measured from the arc start into 0..360, so the smaller
            ' value belongs to the crossing met first along the arc. Example: start at 300°,
            ' crossing at 10°: (10 - 300 + 360) Mod 360 = 70.
            Dim angleLine2Intersection As Double = (((lineCut2 - centerVector).Angle Mod 360) - startAngleArcInDeg + 360) Mod 360

            ' If the start point lies on the removed side, only the middle piece between the two
            ' crossings survives, and it goes to slots 0-1. Otherwise the two end pieces next to
            ' the start and the end survive.
            If (isStartPointInTrimRange And Not isLeftElseRight) OrElse (Not isStartPointInTrimRange And isLeftElseRight) Then

                'Es werden 2 Teile verwendet
                'Der Bogen wird links UND rechts geschnitten
                If (angleLine1Intersection < angleLine2Intersection) Then
                    'Der erste Schnitt (1) soll der Starte
                    'und der zweite Schnitt (2) soll das Ende werden
                    If (isIntersection1OnArc) Then
                        ' The crossing met first along the arc becomes the new start and the later
                        ' one the new end. A crossing that a bounded trim line does not reach
                        ' falls back to the arc's own start or end.
                        newArcVectors(0) = lineCut1
                    Else
                        newArcVectors(0) = startVector
                    End If

                    If (isIntersection2OnArc) Then
                        newArcVectors(1) = lineCut2
                    Else
                        newArcVectors(1) = endVector
                    End If
                Else
                    'Der zweite Schnitt (2) ist der Starte
                    'und der 1. Schnittpunkt wird der Endpunkt vom 1. Bogen
                    If (isIntersection2OnArc) Then
                        newArcVectors(0) = lineCut2
                    Else
                        newArcVectors(0) = startVector
                    End If

                    If (isIntersection1OnArc) Then
                        newArcVectors(1) = lineCut1
                    Else
                        newArcVectors(1) = endVector
                    End If
                End If

                Return True

            Else
                'Wenn nicht, dann werden 4 Zustände gespeichert
                If (isIntersection1OnArc And isIntersection2OnArc) Then

                    'A:  Der erste Schnittpunkt muss der vom Ursprung aus ersten Schnittwinkel sein 
                    If (angleLine1Intersection < angleLine2Intersection) Then
                        'Der erste Teil des Bogens wird mit dem Startpunkt gestartet
                        newArcVectors(0) = startVector 'Q: Könnte das nicht mehr sein, dann vllt wegen kleinen Berechnungsfehlern

                        'und endet bei lineCut1
                        newArcVectors(1) = lineCut1

                        'Der neue zweite Bogen startet bei lineCut2
                        newArcVectors(2) = lineCut2

                        'und endet schließlich bei newEndPoint
                        newArcVectors(3) = endVector
                    Else
                        ' Both crossings lie on the trim segment and the start side is kept, so
                        ' the arc splits in two: start to first crossing in slots 0-1, and second
                        ' crossing to end in slots 2-3. In this branch lineCut2 is met first along
                        ' the arc.
                        newArcVectors(0) = startVector
                        newArcVectors(1) = lineCut2
                        newArcVectors(2) = lineCut1
                        newArcVectors(3) = endVector
                    End If

                    Return True
                Else
                    ' Only one crossing lies on a bounded trim line, so only one end piece
                    ' survives. If the valid crossing comes first along the arc, the piece from
                    ' start to crossing is kept. If it comes second, the piece from crossing to
                    ' end is kept.
                    If angleLine1Intersection < angleLine2Intersection Then
                        If isIntersection1OnArc Then
                            newArcVectors(0) = startVector
                            newArcVectors(1) = lineCut1
                        Else
                            newArcVectors(0) = lineCut2
                            newArcVectors(1) = endVector
                        End If
                    Else
                        If isIntersection2OnArc Then
                            newArcVectors(0) = startVector
                            newArcVectors(1) = lineCut2
                        Else
                            newArcVectors(0) = lineCut1
                            newArcVectors(1) = endVector
                        End If
                    End If

                    Return True
                End If
            End If

        Else

            'Einmal trimmung
            'Schneiden eines Endes des Bogens
            Dim lineCutOnArc As Vector2D = lineCut1
            ' Exactly one crossing lies inside the arc, so the arc has one end on each side of the
            ' trim line. It keeps either start to crossing or crossing to end. With a positive
            ' trimLineLength, a crossing beyond the trim segment leaves the arc unchanged.
            If isIntersection2OnArc Then lineCutOnArc = lineCut2

            'Wenn der Trimm nicht auf der trimLinie liegt dann ist er ungültig
            If trimLineLength > 0 AndAlso Not IsPointOnLine(trimLineStartVector, trimLineDirection, trimLineLength, lineCutOnArc) Then Return False
            'Die Filterregel macht einen Trimm immer rechts oder links des Schnittpunktes

            'Das heißt, dass von den beiden Schnittpunkten mathematisch (wenn der Bogen bei 0 starten würde)
            'Der eine Schnittpunkt vor dem anderen liegt und von sich auf seinem Bogen.
            'Nun kann also in die Richtung des Schnittes geschert werden.

            If isLeftElseRight Then
                'Wenn der Startpunkt links liegt dann ist der Schnittpunkt im Mittelteil -> Die Strecke beginnt aber bei lineCutOnArc
                If isStartPointInTrimRange Then

                    ' Left trim with the start on the side IsPointOnRightSide reports True for.
                    ' That side is kept in a left trim, so the arc now ends at the crossing.
                    newArcVectors(0) = startVector
                    newArcVectors(1) = lineCutOnArc
                Else
                    'Wenn der Startpunkt rechts liegt dann ist der Schnittpunkt ein Maximum am Bogenanfang bis zu dem es geht -> Der Bogen endet bei lineCut

                    newArcVectors(0) = lineCutOnArc
                    newArcVectors(1) = endVector
                End If
            Else
                'Wenn der Startpunkt rechts liegt dann ist der Schnittpunkt ein Maximum am Bogenanfang bis zu dem es geht -> Der Bogen beginnt bei lineCut
                If Not isStartPointInTrimRange Then

                    ' Right trim with the start on the side IsPointOnRightSide reports False for.
                    ' That side is kept in a right trim, so the arc still begins at its start.
                    newArcVectors(0) = startVector
                    newArcVectors(1) = lineCutOnArc
                Else
                    'Wenn der Startpunkt links liegt dann ist der Schnittpunkt im Mitteteil -> Die Strecke endet aber bei lineCutOnArc
                    newArcVectors(0) = lineCutOnArc
                    newArcVectors(1) = endVector
                End If
            End If

            Return True
        End If
    End Function

    Private Shared Function ArcTrimMid(ByVal centerVector As Vector2D, ByVal startVector As Vector2D, ByVal endVector As Vector2D, ByVal trimLine1StartVector As Vector2D, ByVal trimLine1Direction As Vector2D, trimLine1Length As Double, ByVal trimLine2StartVector As Vector2D, ByVal trimLine2Direction As Vector2D, trimLine2Length As Double, ByRef newArcVectors As Vector2D(), ByVal isDelete As Boolean) As Boolean

        '2 Operatioen mit Rückgabewert 1. True, 2. True
        '1. Verschoben und verändert -> True
        '2. Keine Änderung -> True
        '3. Invalider Aufruf


        'Hilfsarrays anlegen um die rechte Trimfunktion zu verwenden
        Dim trimLine1ArcVectors(4) As Vector2D
        Dim trimLine2ArcVectors(4) As Vector2D

        'Der bisherige Bogen kann bis zu aus 2 neuen Bögen bestehen welche hier gespeichert werden
        newArcVectors(0) = Nothing
        newArcVectors(1) = Nothing
        newArcVectors(2) = Nothing
        newArcVectors(3) = Nothing
        newArcVectors(4) = Nothing
        newArcVectors(5) = Nothing

        'Überprüfen ob der Bogen aus verschiedenen Richtungen rechts oder links geschnitten wird
        Dim rightResult As Boolean = ArcTrimRightOrDelete(centerVector, startVector, endVector, trimLine1StartVector, trimLine1Direction, trimLine1Length, trimLine1ArcVectors)
        Dim leftResult As Boolean = ArcTrimLeftOrDelete(centerVector, startVector, endVector, trimLine2StartVector, trimLine2Direction, trimLine2Length, trimLine2ArcVectors)

        'Achtung: Wenn eine Operation ungültig war, gibt es trotzdem Vektoren zurück
        If leftResult Or rightResult Then
            If trimLine1ArcVectors(0) IsNot Nothing AndAlso trimLine2ArcVectors(0) IsNot Nothing Then
                'Wenn beide Trimfunktionen Ergebnisse lieferten

                newArcVectors(0) = trimLine2ArcVectors(0)
                newArcVectors(1) = trimLine2ArcVectors(1)

                'Wenn trimline 2 initial ein Überblieb ist muss dieser abgedeckt sein
                If trimLine2ArcVectors(2) IsNot Nothing Then
                    newArcVectors(2) = trimLine2ArcVectors(2)
                    newArcVectors(3) = trimLine2ArcVectors(3)

                    'Bisheriger Startpunkt
                    newArcVectors(4) = trimLine1ArcVectors(0)
                    'Bisheriger Endpunkt
                    newArcVectors(5) = trimLine1ArcVectors(1)
                Else
                    newArcVectors(2) = trimLine1ArcVectors(0)
                    newArcVectors(3) = trimLine1ArcVectors(1)
                    newArcVectors(4) = trimLine1ArcVectors(2)
                    newArcVectors(5) = trimLine1ArcVectors(3)
                End If
            ElseIf trimLine1ArcVectors(0) IsNot Nothing Then
                'Wenn nur Trimmline 1 verändert hat

                newArcVectors(0) = trimLine1ArcVectors(0)
                newArcVectors(1) = trimLine1ArcVectors(1)
                newArcVectors(2) = trimLine1ArcVectors(2)
                newArcVectors(3) = trimLine1ArcVectors(3)
            ElseIf trimLine2ArcVectors(0) IsNot Nothing Then
                'Wenn nur Trimmline 2 verändert hat

                newArcVectors(0) = trimLine2ArcVectors(0)
                newArcVectors(1) = trimLine2ArcVectors(1)
                newArcVectors(2) = trimLine2ArcVectors(2)
                newArcVectors(3) = trimLine2ArcVectors(3)
            Else
                'Wenn beide Linien versucht haben zu trimmen jedoch keine Veränderung möglich -> Beide
                'Bögen weg
                Return isDelete And leftResult And rightResult
            End If
            Return True
        Else
            'Wenn keiner der beiden Funktionen eine Operation ausführen konnte
            Return False
        End If

    End Function


    ''' <summary>
    ''' Entfernt von einer beliebigen Linie den linken Teil links der trimLine
    ''' </summary>
    ''' <param name="startVector">Der Startpunkt der Linie</param>
    ''' <param name="endVector">Der Endpunkt der Linie</param>
    ''' <param name="trimLineStartVector">Startpunkt begrenzende Linie</param>
    ''' <param name="trimLineDirection">Richtung der Begrenzungslinie</param>
    ''' <param name="newLineVectors">Array von Vektoren, in das die neuen Punkte der Linie zu speichern sind</param>
    ''' <returns>Funktionsausführung erfolgreich?</returns>
    Public Shared Function LineTrimLeft(ByVal startVector As Vector2D, ByVal endVector As Vector2D, ByVal trimLineStartVector As Vector2D, ByVal trimLineDirection As Vector2D, ByRef newLineVectors As Vector2D()) As Boolean
        ' Line trims need newLineVectors with at least two elements, and LineTrimMid needs four.
        ' Without OrDelete, a line lying wholly in the removed region returns False, the same
        ' result as an unchanged line.
        Return LineTrim(startVector, endVector, trimLineStartVector, trimLineDirection, -1, newLineVectors, True, False)
    End Function

    ''' <summary>
    ''' Entfernt von einer beliebigen Linie den linken Teil links der TrimLine bis zu einer Länge
    ''' </summary>
    ''' <param name="startVector">Der Startpunkt der Linie</param>
    ''' <param name="endVector">Der Endpunkt der Linie</param>
    ''' <param name="trimLineStartVector">Startpunkt begrenzende Linie</param>
    ''' <param name="trimLineDirection">Richtung der Begrenzungslinie</param>
    ''' <param name="trimLineLength">Falls die Linie eine Länge besitzt, dann kann diese angegeben werden, um zu prüfen, ob der Punkt auch auf der Strecke liegt (die Länge kann auch negativ sein für eine Gegenrichtungsstrecke) (Optional wenn -1, dann gibt es eine unendliche Gerade als Linie)</param>
    ''' <param name="newLineVectors">Array von Vektoren, in das die neuen Punkte der Linie zu speichern sind</param>
    ''' <returns>Funktionsausführung erfolgreich?</returns>
    Public Shared Function LineTrimLeft(ByVal startVector As Vector2D, ByVal endVector As Vector2D, ByVal trimLineStartVector As Vector2D, ByVal trimLineDirection As Vector2D, ByVal trimLineLength As Double, ByRef newLineVectors As Vector2D()) As Boolean
        Return LineTrim(startVector, endVector, trimLineStartVector, trimLineDirection, trimLineLength, newLineVectors, True, False)
    End Function

    ''' <summary>
    ''' Entfernt, wenn gegeben, den linken Teil links der trimLine von einer beliebigen Linie, sodass die Linie ggf gelöscht wird
    ''' Das heißt: Der Endpunkt der Linie darf links vom Start und links der TrimLine liegen. Dann wird eine verkürzte Linie gezeichnet. Wenn die Linie links der TrimLine beginnt jedoch die TrimLine links oder vor der Linie endet, dann wird die Strecke des Vektors als Ganzes gelöscht.
    ''' </summary>
    ''' <param name="startVector">Der Startpunkt der Linie</param>
    ''' <param name="endVector">Der Endpunkt der Linie</param>
    ''' <param name="trimLineStartVector">Startpunkt begrenzende Linie</param>
    ''' <param name="trimLineDirection">Richtung der Begrenzungslinie</param>
    ''' <param name="newLineVectors">Array von Vektoren, in das die neuen Punkte der Linie zu speichern sind</param>
    ''' <returns>Funktionsausführung erfolgreich?</returns>
    Public Shared Function LineTrimLeftOrDelete(ByVal startVector As Vector2D, ByVal endVector As Vector2D, ByVal trimLineStartVector As Vector2D, ByVal trimLineDirection As Vector2D, ByRef newLineVectors As Vector2D()) As Boolean
        Return LineTrim(startVector, endVector, trimLineStartVector, trimLineDirection, -1, newLineVectors, True, True)
    End Function

    ''' <summary>
    ''' Entfernt, wenn gegeben, den linken Teil links der trimLine von einer beliebigen Linie bis zu einer Länge, sodass die Linie ggf gelöscht wird
    ''' Das heißt: Der Endpunkt der Linie darf links vom Start und links der TrimLine liegen. Dann wird eine verkürzte Linie gezeichnet. Wenn die Linie links der TrimLine beginnt jedoch die TrimLine links oder vor der Linie endet, dann wird die Strecke des Vektors als Ganzes gelöscht.
    ''' </summary>
    ''' <param name="startVector">Der Startpunkt der Linie</param>
    ''' <param name="endVector">Der Endpunkt der Linie</param>
    ''' <param name="trimLineStartVector">Startpunkt begrenzende Linie</param>
    ''' <param name="trimLineDirection">Richtung der Begrenzungslinie</param>
    ''' <param name="trimLineLength">Falls die Linie eine Länge besitzt, dann kann diese angegeben werden, um zu prüfen, ob der Punkt auch auf der Strecke liegt (die Länge kann auch negativ sein für eine Gegenrichtungsstrecke) (Optional wenn -1, dann gibt es eine unendliche Gerade als Linie)</param>
    ''' <param name="newLineVectors">Array von Vektoren, in das die neuen Punkte der Linie zu speichern sind</param>
    ''' <returns>Funktionsausführung erfolgreich?</returns>
    Public Shared Function LineTrimLeftOrDelete(ByVal startVector As Vector2D, ByVal endVector As Vector2D, ByVal trimLineStartVector As Vector2D, ByVal trimLineDirection As Vector2D, ByVal trimLineLength As Double, ByRef newLineVectors As Vector2D()) As Boolean
        Return LineTrim(startVector, endVector, trimLineStartVector, trimLineDirection, trimLineLength, newLineVectors, True, True)
    End Function

    ''' <summary>
    ''' Entfernt von einer beliebigen Linie den rechten Teil rechts der trimLine
    ''' </summary>
    ''' <param name="startVector">Der Startpunkt der Linie</param>
    ''' <param name="endVector">Der Endpunkt der Linie</param>
    ''' <param name="trimLineStartVector">Startpunkt begrenzende Linie</param>
    ''' <param name="trimLineDirection">Richtung der Begrenzungslinie</param>
    ''' <param name="newLineVectors">Array von Vektoren, in das die neuen Punkte der Linie zu speichern sind</param>
    ''' <returns>Funktionsausführung erfolgreich?</returns>
    Public Shared Function LineTrimRight(ByVal startVector As Vector2D, ByVal endVector As Vector2D, ByVal trimLineStartVector As Vector2D, ByVal trimLineDirection As Vector2D, ByRef newLineVectors As Vector2D()) As Boolean
        Return LineTrim(startVector, endVector, trimLineStartVector, trimLineDirection, -1, newLineVectors, False, False)
    End Function

    ''' <summary>
    ''' Entfernt von einer beliebigen Linie den rechten Teil rechts der TrimLine bis zu einer Länge
    ''' </summary>
    ''' <param name="startVector">Der Startpunkt der Linie</param>
    ''' <param name="endVector">Der Endpunkt der Linie</param>
    ''' <param name="trimLineStartVector">Startpunkt begrenzende Linie</param>
    ''' <param name="trimLineDirection">Richtung der Begrenzungslinie</param>
    ''' <param name="trimLineLength">Falls die Linie eine Länge besitzt, dann kann diese angegeben werden, um zu prüfen, ob der Punkt auch auf der Strecke liegt (die Länge kann auch negativ sein für eine Gegenrichtungsstrecke) (Optional wenn -1, dann gibt es eine unendliche Gerade als Linie)</param>
    ''' <param name="newLineVectors">Array von Vektoren, in das die neuen Punkte der Linie zu speichern sind</param>
    ''' <returns>Funktionsausführung erfolgreich?</returns>
    Public Shared Function LineTrimRight(ByVal startVector As Vector2D, ByVal endVector As Vector2D, ByVal trimLineStartVector As Vector2D, ByVal trimLineDirection As Vector2D, ByVal trimLineLength As Double, ByRef newLineVectors As Vector2D()) As Boolean
        Return LineTrim(startVector, endVector, trimLineStartVector, trimLineDirection, trimLineLength, newLineVectors, False, False)
    End Function

    ''' <summary>
    ''' Entfernt, wenn gegeben, den rechten Teil rechts der trimLine von einer beliebigen Linie
    ''' </summary>
    ''' <param name="startVector">Der Startpunkt der Linie</param>
    ''' <param name="endVector">Der Endpunkt der Linie</param>
    ''' <param name="trimLineStartVector">Startpunkt begrenzende Linie</param>
    ''' <param name="trimLineDirection">Richtung der Begrenzungslinie</param>
    ''' <param name="newLineVectors">Array von Vektoren, in das die neuen Punkte der Linie zu speichern sind</param>
    ''' <returns>Funktionsausführung erfolgreich?</returns>
    Public Shared Function LineTrimRightOrDelete(ByVal startVector As Vector2D, ByVal endVector As Vector2D, ByVal trimLineStartVector As Vector2D, ByVal trimLineDirection As Vector2D, ByRef newLineVectors As Vector2D()) As Boolean
        Return LineTrim(startVector, endVector, trimLineStartVector, trimLineDirection, -1, newLineVectors, False, True)
    End Function

    ''' <summary>
    ''' Entfernt, wenn gegeben, den rechten Teil rechts der trimLine bis zu einer Länge von einer beliebigen Linie
    ''' </summary>
    ''' <param name="startVector">Der Startpunkt der Linie</param>
    ''' <param name="endVector">Der Endpunkt der Linie</param>
    ''' <param name="trimLineStartVector">Startpunkt begrenzende Linie</param>
    ''' <param name="trimLineDirection">Richtung der Begrenzungslinie</param>
    ''' <param name="trimLineLength">Falls die Linie eine Länge besitzt, dann kann diese angegeben werden, um zu prüfen, ob der Punkt auch auf der Strecke liegt (die Länge kann auch negativ sein für eine Gegenrichtungsstrecke) (Optional wenn -1, dann gibt es eine unendliche Gerade als Linie)</param>
    ''' <param name="newLineVectors">Array von Vektoren, in das die neuen Punkte der Linie zu speichern sind</param>
    ''' <returns>Funktionsausführung erfolgreich?</returns>
    Public Shared Function LineTrimRightOrDelete(ByVal startVector As Vector2D, ByVal endVector As Vector2D, ByVal trimLineStartVector As Vector2D, ByVal trimLineDirection As Vector2D, ByVal trimLineLength As Double, ByRef newLineVectors As Vector2D()) As Boolean
        Return LineTrim(startVector, endVector, trimLineStartVector, trimLineDirection, trimLineLength, newLineVectors, False, True)
    End Function


    ''' <summary>
    ''' Entfernt, wenn gegeben, den Teil von einer beliebigen Linie zwischen den trimLines: Links und Rechts der ersten trimLine und links der zweiten trimLine
    ''' </summary>
    ''' <param name="startVector">Der Startpunkt der Linie</param>
    ''' <param name="endVector">Der Endpunkt der Linie</param>
    ''' <param name="trimLine1StartVector">Startpunkt erster begrenzender Linie</param>
    ''' <param name="trimLine1Direction">Richtung der ersten Begrenzungslinie</param>
    ''' <param name="trimLine2StartVector">Startpunkt zweiter begrenzender Linie</param>
    ''' <param name="trimLine2Direction">Richtung der zweiten Begrenzungslinie</param>
    ''' <param name="newLineVectors">Array von Vektoren, in das die neuen Punkte der Linie zu speichern sind</param>
    ''' <returns>Funktionsausführung erfolgreich?</returns>
    Public Shared Function LineTrimMid(ByVal startVector As Vector2D, ByVal endVector As Vector2D, ByVal trimLine1StartVector As Vector2D, ByVal trimLine1Direction As Vector2D, ByVal trimLine2StartVector As Vector2D, ByVal trimLine2Direction As Vector2D, ByRef newLineVectors As Vector2D()) As Boolean
        Return LineTrimMid(startVector, endVector, trimLine1StartVector, trimLine1Direction, -1, trimLine2StartVector, trimLine2Direction, -1, newLineVectors, False)
    End Function

    ''' <summary>
    ''' Entfernt, wenn gegeben, den Teil von einer beliebigen Linie zwischen den trimLines: Links und Rechts der ersten trimLine und links der zweiten trimLine
    ''' </summary>
    ''' <param name="startVector">Der Startpunkt der Linie</param>
    ''' <param name="endVector">Der Endpunkt der Linie</param>
    ''' <param name="trimLine1StartVector">Startpunkt erster begrenzende Linie</param>
    ''' <param name="trimLine1Direction">Richtung der ersten Begrenzungslinie</param>
    ''' <param name="trimLine1Length">Falls die erste Linie eine Länge besitzt, dann kann diese angegeben werden, um zu prüfen, ob der Punkt auch auf der Strecke liegt (die Länge kann auch negativ sein für eine Gegenrichtungsstrecke) (Optional wenn -1, dann gibt es eine unendliche Gerade als Linie)</param>
    ''' <param name="trimLine2StartVector">Startpunkt zweiter begrenzender Linie</param>
    ''' <param name="trimLine2Direction">Richtung der zweiten Begrenzungslinie</param>
    ''' <param name="trimLine2Length">Falls die zweite Linie eine Länge besitzt, dann kann diese angegeben werden, um zu prüfen, ob der Punkt auch auf der Strecke liegt (die Länge kann auch negativ sein für eine Gegenrichtungsstrecke) (Optional wenn -1, dann gibt es eine unendliche Gerade als Linie)</param>
    ''' <param name="newLineVectors">Array von Vektoren, in das die neuen Punkte der Linie zu speichern sind</param>
    ''' <returns>Funktionsausführung erfolgreich?</returns>
    Public Shared Function LineTrimMid(ByVal startVector As Vector2D, ByVal endVector As Vector2D, ByVal trimLine1StartVector As Vector2D, ByVal trimLine1Direction As Vector2D, ByVal trimLine1Length As Double, ByVal trimLine2StartVector As Vector2D, ByVal trimLine2Direction As Vector2D, ByVal trimLine2Length As Double, ByRef newLineVectors As Vector2D()) As Boolean
        Return LineTrimMid(startVector, endVector, trimLine1StartVector, trimLine1Direction, trimLine1Length, trimLine2StartVector, trimLine2Direction, trimLine2Length, newLineVectors, False)
    End Function


    ''' <summary>
    ''' Entfernt, wenn gegeben, den Teil von einer beliebigen Linie zwischen den trimLines: Links und Rechts der ersten trimLine und links der zweiten trimLine und löscht die Linie, wenn nötig
    ''' </summary>
    ''' <param name="startVector">Der Startpunkt der Linie</param>
    ''' <param name="endVector">Der Endpunkt der Linie</param>
    ''' <param name="trimLine1StartVector">Startpunkt erster begrenzende Linie</param>
    ''' <param name="trimLine1Direction">Richtung der ersten Begrenzungslinie</param>
    ''' <param name="trimLine2StartVector">Startpunkt zweiter begrenzender Linie</param>
    ''' <param name="trimLine2Direction">Richtung der zweiten Begrenzungslinie</param>
    ''' <param name="newLineVectors">Array von Vektoren, in das die neuen Punkte der Linie zu speichern sind</param>
    ''' <returns>Funktionsausführung erfolgreich?</returns>
    Public Shared Function LineTrimMidOrDelete(ByVal startVector As Vector2D, ByVal endVector As Vector2D, ByVal trimLine1StartVector As Vector2D, ByVal trimLine1Direction As Vector2D, ByVal trimLine2StartVector As Vector2D, ByVal trimLine2Direction As Vector2D, ByRef newLineVectors As Vector2D()) As Boolean
        Return LineTrimMid(startVector, endVector, trimLine1StartVector, trimLine1Direction, -1, trimLine2StartVector, trimLine2Direction, -1, newLineVectors, True)
    End Function

    ''' <summary>
    ''' Entfernt, wenn gegeben, den Teil von einer beliebigen Linie zwischen den trimLines: Links und Rechts der ersten trimLine und links der zweiten trimLine und löscht die Linie, wenn nötig
    ''' </summary>
    ''' <param name="startVector">Der Startpunkt der Linie</param>
    ''' <param name="endVector">Der Endpunkt der Linie</param>
    ''' <param name="trimLine1StartVector">Startpunkt erster begrenzende Linie</param>
    ''' <param name="trimLine1Direction">Richtung der ersten Begrenzungslinie</param>
    ''' <param name="trimLine1Length">Falls die erste Linie eine Länge besitzt, dann kann diese angegeben werden, um zu prüfen, ob der Punkt auch auf der Strecke liegt (die Länge kann auch negativ sein für eine Gegenrichtungsstrecke) (Optional wenn -1, dann gibt es eine unendliche Gerade als Linie)</param>
    ''' <param name="trimLine2StartVector">Startpunkt zweiter begrenzender Linie</param>
    ''' <param name="trimLine2Direction">Richtung der zweiten Begrenzungslinie</param>
    ''' <param name="trimLine2Length">Falls die zweite Linie eine Länge besitzt, dann kann diese angegeben werden, um zu prüfen, ob der Punkt auch auf der Strecke liegt (die Länge kann auch negativ sein für eine Gegenrichtungsstrecke) (Optional wenn -1, dann gibt es eine unendliche Gerade als Linie)</param>
    ''' <param name="newLineVectors">Array von Vektoren, in das die neuen Punkte der Linie zu speichern sind</param>
    ''' <returns>Funktionsausführung erfolgreich?</returns>
    Public Shared Function LineTrimMidOrDelete(ByVal startVector As Vector2D, ByVal endVector As Vector2D, ByVal trimLine1StartVector As Vector2D, ByVal trimLine1Direction As Vector2D, ByVal trimLine1Length As Double, ByVal trimLine2StartVector As Vector2D, ByVal trimLine2Direction As Vector2D, ByVal trimLine2Length As Double, ByRef newLineVectors As Vector2D()) As Boolean
        Return LineTrimMid(startVector, endVector, trimLine1StartVector, trimLine1Direction, trimLine1Length, trimLine2StartVector, trimLine2Direction, trimLine2Length, newLineVectors, True)
    End Function


    ''' <summary>
    ''' Entfernt links von der ersten trimLine und rechts der zweiten trimLine -- soll nur die Linie verkürzen ohne über den Winkel hinauszuführen WICHTIG
    ''' </summary>
    ''' <param name="startVector">Der Startpunkt der Linie</param>
    ''' <param name="endVector">Der Endpunkt der Linie</param>
    ''' <param name="trimLine1StartVector">Startpunkt erster begrenzender Linie</param>
    ''' <param name="trimLine1Direction">Richtung der ersten Begrenzungslinie</param>
    ''' <param name="trimLine2StartVector">Startpunkt zweiter begrenzender Linie</param>
    ''' <param name="trimLine2Direction">Richtung der zweiten Begrenzungslinie</param>
    ''' <param name="newLineVectors">Array von Vektoren, in das die neuen Punkte der Linie zu speichern sind (Vorsicht: Das Array wird nicht mit überschüssigen 0-Zuweisungen der Indizes wieder zurückgegeben!)</param>
    ''' <returns>Funktionsausführung erfolgreich?</returns>
    Public Shared Function LineTrimLeftAndRight(ByVal startVector As Vector2D, ByVal endVector As Vector2D, ByVal trimLine1StartVector As Vector2D, ByVal trimLine1Direction As Vector2D, ByVal trimLine2StartVector As Vector2D, ByVal trimLine2Direction As Vector2D, ByRef newLineVectors As Vector2D()) As Boolean
        Return LineTrimLeftAndRight(startVector, endVector, trimLine1StartVector, trimLine1Direction, -1, trimLine2StartVector, trimLine2Direction, -1, newLineVectors, False)
    End Function

    ''' <summary>
    ''' Entfernt links von der ersten trimLine und rechts der zweiten trimLine -- soll nur die Linie verkürzen ohne über den Winkel hinauszuführen WICHTIG
    ''' </summary>
    ''' <param name="startVector">Der Startpunkt der Linie</param>
    ''' <param name="endVector">Der Endpunkt der Linie</param>
    ''' <param name="trimLine1StartVector">Startpunkt erster begrenzender Linie</param>
    ''' <param name="trimLine1Direction">Richtung der ersten Begrenzungslinie</param>
    ''' <param name="trimLine1Length">Falls die erste Linie eine Länge besitzt, dann kann diese angegeben werden, um zu prüfen, ob der Punkt auch auf der Strecke liegt (die Länge kann auch negativ sein für eine Gegenrichtungsstrecke) (Optional wenn -1, dann gibt es eine unendliche Gerade als Linie)</param>
    ''' <param name="trimLine2StartVector">Startpunkt zweiter begrenzender Linie</param>
    ''' <param name="trimLine2Direction">Richtung der zweiten Begrenzungslinie</param>
    ''' <param name="trimLine2Length">Falls die zweite Linie eine Länge besitzt, dann kann diese angegeben werden, um zu prüfen, ob der Punkt auch auf der Strecke liegt (die Länge kann auch negativ sein für eine Gegenrichtungsstrecke) (Optional wenn -1, dann gibt es eine unendliche Gerade als Linie)</param>
    ''' <param name="newLineVectors">Array von Vektoren, in das die neuen Punkte der Linie zu speichern sind (Vorsicht: Das Array wird nicht mit überschüssigen 0-Zuweisungen der Indizes wieder zurückgegeben!)</param>
    ''' <returns>Funktionsausführung erfolgreich?</returns>
    Public Shared Function LineTrimLeftAndRight(ByVal startVector As Vector2D, ByVal endVector As Vector2D, ByVal trimLine1StartVector As Vector2D, ByVal trimLine1Direction As Vector2D, trimLine1Length As Double, ByVal trimLine2StartVector As Vector2D, ByVal trimLine2Direction As Vector2D, trimLine2Length As Double, ByRef newLineVectors As Vector2D()) As Boolean
        Return LineTrimLeftAndRight(startVector, endVector, trimLine1StartVector, trimLine1Direction, trimLine1Length, trimLine2StartVector, trimLine2Direction, trimLine2Length, newLineVectors, False)
    End Function

    ''' <summary>
    ''' Entfernt links von der ersten trimLine und rechts der zweiten trimLine -- soll nur die Linie verkürzen ohne über den Winkel hinauszuführen WICHTIG Und löscht die Linie, wenn nötig
    ''' </summary>
    ''' <param name="startVector">Der Startpunkt der Linie</param>
    ''' <param name="endVector">Der Endpunkt der Linie</param>
    ''' <param name="trimLine1StartVector">Startpunkt erster begrenzende Linie</param>
    ''' <param name="trimLine1Direction">Richtung der ersten Begrenzungslinie</param>
    ''' <param name="trimLine2StartVector">Startpunkt zweiter begrenzender Linie</param>
    ''' <param name="trimLine2Direction">Richtung der zweiten Begrenzungslinie</param>
    ''' <param name="newLineVectors">Array von Vektoren, in das die neuen Punkte der Linie zu speichern sind (Vorsicht: Das Array wird nicht mit überschüssigen 0-Zuweisungen der Indizes wieder zurückgegeben!)</param>
    ''' <returns>Funktionsausführung erfolgreich?</returns>
    Public Shared Function LineTrimLeftAndRightOrDelete(ByVal startVector As Vector2D, ByVal endVector As Vector2D, ByVal trimLine1StartVector As Vector2D, ByVal trimLine1Direction As Vector2D, ByVal trimLine2StartVector As Vector2D, ByVal trimLine2Direction As Vector2D, ByRef newLineVectors As Vector2D()) As Boolean
        Return LineTrimLeftAndRight(startVector, endVector, trimLine1StartVector, trimLine1Direction, -1, trimLine2StartVector, trimLine2Direction, -1, newLineVectors, True)
    End Function

    ''' <summary>
    ''' Entfernt links von der ersten trimLine bis zu einer Länge und rechts der zweiten trimLine bis zu einer Länge -- soll nur die Linie verkürzen ohne über den Winkel hinauszuführen WICHTIG Und löscht die Linie, wenn nötig
    ''' </summary>
    ''' <param name="startVector">Der Startpunkt der Linie</param>
    ''' <param name="endVector">Der Endpunkt der Linie</param>
    ''' <param name="trimLine1StartVector">Startpunkt erster begrenzender Linie</param>
    ''' <param name="trimLine1Direction">Richtung der ersten Begrenzungslinie</param>
    ''' <param name="trimLine1Length">Falls die erste Linie eine Länge besitzt, dann kann diese angegeben werden, um zu prüfen, ob der Punkt auch auf der Strecke liegt (die Länge kann auch negativ sein für eine Gegenrichtungsstrecke) (Optional wenn -1, dann gibt es eine unendliche Gerade als Linie)</param>
    ''' <param name="trimLine2StartVector">Startpunkt zweiter begrenzender Linie</param>
    ''' <param name="trimLine2Direction">Richtung der zweiten Begrenzungslinie</param>
    ''' <param name="trimLine2Length">Falls die zweite Linie eine Länge besitzt, dann kann diese angegeben werden, um zu prüfen, ob der Punkt auch auf der Strecke liegt (die Länge kann auch negativ sein für eine Gegenrichtungsstrecke) (Optional wenn -1, dann gibt es eine unendliche Gerade als Linie)</param>
    ''' <param name="newLineVectors">Array von Vektoren, in das die neuen Punkte der Linie zu speichern sind (Vorsicht: Das Array wird nicht mit überschüssigen 0-Zuweisungen der Indizes wieder zurückgegeben!)</param>
    ''' <returns>Funktionsausführung erfolgreich?</returns>
    Public Shared Function LineTrimLeftAndRightOrDelete(ByVal startVector As Vector2D, ByVal endVector As Vector2D, ByVal trimLine1StartVector As Vector2D, ByVal trimLine1Direction As Vector2D, ByVal trimLine1Length As Double, ByVal trimLine2StartVector As Vector2D, ByVal trimLine2Direction As Vector2D, ByVal trimLine2Length As Double, ByRef newLineVectors As Vector2D()) As Boolean
        Return LineTrimLeftAndRight(startVector, endVector, trimLine1StartVector, trimLine1Direction, trimLine1Length, trimLine2StartVector, trimLine2Direction, trimLine2Length, newLineVectors, True)
    End Function

    ''' <summary>
    ''' Trims the segment from startVector to endVector at one trim line. newLineVectors must hold
    ''' at least two elements. Return values follow ArcTrim. True with both slots set means the
    ''' segment is replaced by newLineVectors(0) to (1). True with both Nothing means it is removed,
    ''' which happens only when isDelete is set. False means unchanged. A segment is shortened only
    ''' when its endpoints lie strictly on opposite sides of the trim line.
    ''' </summary>
    Private Shared Function LineTrim(ByVal startVector As Vector2D, ByVal endVector As Vector2D, ByVal trimLineStartVector As Vector2D, ByVal trimLineDirection As Vector2D, ByVal trimLineLength As Double, ByRef newLineVectors As Vector2D(), ByVal isLeftElseRight As Boolean, ByVal isDelete As Boolean) As Boolean

        newLineVectors(0) = Nothing
        newLineVectors(1) = Nothing

        'Beide Punkte der Linie liegen auf der TrimLine, sodass sie ganz verschwindet 
        If IsPointOnLine(trimLineStartVector, trimLineDirection, trimLineLength, startVector) AndAlso IsPointOnLine(trimLineStartVector, trimLineDirection, trimLineLength, endVector) Then
            ' Both endpoints lie on the trim line within 0.0001, and also on its segment when
            ' trimLineLength is not negative. Nothing is left to keep.
            Return isDelete
        End If

        'Prüfen ob einer der beiden Punkte auf der Trimlinie liegt
        'Sonderfall
        If IsPointOnLine(trimLineStartVector, trimLineDirection, trimLineLength, startVector) Then

            'Trimmlien sind direkt auf Startpunkt der Linie -> Bogen verkürzen mit Maßieren ob rechts oder links des zu löschenden Bereiches
            If IsPointOnRightSide(trimLineStartVector, trimLineStartVector + trimLineDirection, endVector) And Not isLeftElseRight OrElse Not IsPointOnRightSide(trimLineStartVector, trimLineStartVector + trimLineDirection, endVector) And isLeftElseRight Then Return isDelete
            ' An endpoint on the trim line never gives a shortened segment. The other endpoint
            ' decides between removing the whole segment and leaving it unchanged.
            Return False
        ElseIf IsPointOnLine(trimLineStartVector, trimLineDirection, trimLineLength, endVector) Then
            'Trimmlien sind direkt auf Endpunkt der Linie -> Bogen verkürzen mit Maßieren ob rechts oder links des zu löschenden Bereiches
            If IsPointOnRightSide(trimLineStartVector, trimLineStartVector + trimLineDirection, startVector) And Not isLeftElseRight OrElse Not IsPointOnRightSide(trimLineStartVector, trimLineStartVector + trimLineDirection, startVector) And isLeftElseRight Then Return isDelete
            Return False
        End If

        Dim tmpTrimLinePoint As Vector2D = trimLineStartVector + trimLineDirection

        ' If both endpoints give the same answer, the segment does not cross the trim line and is
        ' kept or removed as a whole.
        Dim isStartPointInTrimRange As Boolean = IsPointOnRightSide(trimLineStartVector, tmpTrimLinePoint, startVector)
        Dim isEndPointInTrimRange As Boolean = IsPointOnRightSide(trimLineStartVector, tmpTrimLinePoint, endVector)

        If isStartPointInTrimRange = isEndPointInTrimRange Then
            'Ist der Startpunkt des Vektors links der Trimlinie, dann kann er überhaupt nicht getrimmt werden.
            'maszieren des winkels des Vektors
            'Wenn Nicht -> rechts Trimmen
            If (Not isStartPointInTrimRange AndAlso isLeftElseRight) OrElse (isStartPointInTrimRange AndAlso Not isLeftElseRight) Then
                'Der Bogen ist komplett Links der Trimlinie -> er wird nicht gezeichnet
                Return isDelete
            End If

            'Der Bogen ist komplett rechts der Trimlinie -> Er wird gezeichnet
            Return False
        End If

        'Indirekte-Translation => Jetzt beginnt der indirket geschnittene Teil
        'Wenn die Richtungen unterschiedliche Werte haben -> es gibt einen Angleichspunkt
        '   Der Angleichspunkt ist der Schnittpunkt der unendlichen Geraden
        'Die Unendlichkeit der Geraden ist dadurch tolleriert weil eh nur ein Richtungswinkel angegeben ist
        'Für den Schnittpunkt wird zwischen zwei Punkten des StartNines noch das tmpTLP angegeben
        Dim secutPoint As Vector2D = IntersectionLineLine(startVector, endVector, trimLineStartVector, tmpTrimLinePoint)

        'Es darf nicht die Strecke überschritten werden, wenn eine Strecke angegeben ist
        If trimLineLength > 0 AndAlso Not IsPointOnLine(trimLineStartVector, trimLineDirection, trimLineLength, secutPoint) Then Return False

        'Wenn die Linie geschnitten werden soll
        'Sehr gefählich die Filterung -> darf nur so an die Funktion gerichtet sein
        If isStartPointInTrimRange And Not isLeftElseRight OrElse Not isStartPointInTrimRange And isLeftElseRight Then
            ' The endpoint on the removed side is replaced by the crossing. The endpoints lie on
            ' opposite sides, so the crossing of the two infinite lines falls within the segment.
            ' Example: segment (0,0)-(10,0) and a trim line at x = 4, with the start on the
            ' removed side, keeps (4,0)-(10,0).
            newLineVectors(0) = secutPoint
            newLineVectors(1) = endVector
        Else
            newLineVectors(0) = startVector
            newLineVectors(1) = secutPoint
        End If
        Return True
    End Function

    Private Shared Function LineTrimMid(ByVal startVector As Vector2D, ByVal endVector As Vector2D, ByVal trimLine1StartVector As Vector2D, ByVal trimLine1Direction As Vector2D, trimLine1Length As Double, ByVal trimLine2StartVector As Vector2D, ByVal trimLine2Direction As Vector2D, trimLine2Length As Double, ByRef newLineVectors As Vector2D(), ByVal isDelete As Boolean) As Boolean

        'Hilfsarrays anlegen um die rechte Trimfunktion zu verwenden
        Dim trimLine1LineVectors(1) As Vector2D
        Dim trimLine2LineVectors(1) As Vector2D

        'Die bisherige Linie kann bis zu aus 2 neuen Bögen bestehen welche hier gespeichert werden
        newLineVectors(0) = Nothing
        newLineVectors(1) = Nothing
        newLineVectors(2) = Nothing
        newLineVectors(3) = Nothing

        'Überprüfen ob der Bogen aus verschiedenen Richtungen rechts oder links geschnitten wird
        Dim rightResult As Boolean = LineTrimRightOrDelete(startVector, endVector, trimLine1StartVector, trimLine1Direction, trimLine1Length, trimLine1LineVectors)
        Dim leftResult As Boolean = LineTrimLeftOrDelete(startVector, endVector, trimLine2StartVector, trimLine2Direction, trimLine2Length, trimLine2LineVectors)

        'Achtung: Wenn eine Operation ungültig war, gibt es trotzdem Vektoren zurück
        If leftResult Or rightResult Then
            If trimLine1LineVectors(0) IsNot Nothing AndAlso trimLine2LineVectors(0) IsNot Nothing Then
                'Wenn beide Trimfunktionen Ergebnisse lieferten
                'Schauen ob trimLine1 links oder rechts der TrimLine2 ist
                If System.Math.Abs((trimLine1LineVectors(1) - trimLine1LineVectors(0)).Angle - (trimLine2LineVectors(0) - trimLine1LineVectors(1)).Angle) < 0.0001 Then
                    ' Piece 1 is listed first when the step from its end to piece 2's start runs
                    ' in piece 1's own direction, with the angles equal within 0.0001 degrees.
                    ' This keeps the two pieces ordered along the segment.
                    newLineVectors(0) = trimLine1LineVectors(0)
                    newLineVectors(1) = trimLine1LineVectors(1)
                    newLineVectors(2) = trimLine2LineVectors(0)
                    newLineVectors(3) = trimLine2LineVectors(1)
                Else
                    newLineVectors(0) = trimLine2LineVectors(0)
                    newLineVectors(1) = trimLine2LineVectors(1)
                    newLineVectors(2) = trimLine1LineVectors(0)
                    newLineVectors(3) = trimLine1LineVectors(1)
                End If

            ElseIf trimLine1LineVectors(0) IsNot Nothing Then
                'Wenn nur Trimmline 1 verändert hat
                newLineVectors(0) = trimLine1LineVectors(0)
                newLineVectors(1) = trimLine1LineVectors(1)
            ElseIf trimLine2LineVectors(0) IsNot Nothing Then
                'Wenn nur Trimmline 2 verändert hat
                newLineVectors(0) = trimLine2LineVectors(0)
                newLineVectors(1) = trimLine2LineVectors(1)
            Else
                'Wenn beide Linien versucht haben zu trimmen jedoch keine Veränderung möglich -> Beide
                'Bögen weg
                Return isDelete And leftResult And rightResult
            End If

            Return True
        Else
            'Wenn keiner der beiden Funktionen eine Operation ausführen konnte
            Return False
        End If

    End Function

    Private Shared Function LineTrimLeftAndRight(ByVal startVector As Vector2D, ByVal endVector As Vector2D, ByVal trimLine1StartVector As Vector2D, ByVal trimLine1Direction As Vector2D, trimLine1Length As Double, ByVal trimLine2StartVector As Vector2D, ByVal trimLine2Direction As Vector2D, trimLine2Length As Double, ByRef newLineVectors As Vector2D(), ByVal isDelete As Boolean) As Boolean

        'Hilfsarrays anlegen um die rechte Trimfunktion zu verwenden
        Dim trimLine1LineVectors(1) As Vector2D
        Dim trimLine2LineVectors(1) As Vector2D

        newLineVectors(0) = Nothing
        newLineVectors(1) = Nothing

        'Überprüfen ob der Bogen aus verschiedenen Richtungen rechts oder links geschnitten wird
        Dim leftResult As Boolean = LineTrimLeftOrDelete(startVector, endVector, trimLine1StartVector, trimLine1Direction, trimLine1Length, trimLine1LineVectors)
        Dim rightResult As Boolean = LineTrimRightOrDelete(startVector, endVector, trimLine2StartVector, trimLine2Direction, trimLine2Length, trimLine2LineVectors)

        'Wenn eine Operation ungültig war, gibt es trotzdem Vektoren zurück
        If rightResult Or leftResult Then
            If trimLine1LineVectors(0) IsNot Nothing AndAlso trimLine2LineVectors(0) IsNot Nothing Then
                'Wenn beide Trimfunktionen Ergebnisse lieferten

                'Schauen ob Punkt 1 bei linetrim1 ist oder auf trimLine2 -> Schauen durch die Winkel ob Punkt 1 auf trimline1 liegt
                'Schauen in welche Richtung aber vorrausgehende Prüfung relevant

                '"Auflösung"
                'Maszieren ob trimLine1LineVectors(0) leigt
                If IsPointOnLine(trimLine1StartVector, trimLine1Direction, trimLine1LineVectors(0)) Then
                    newLineVectors(0) = trimLine1LineVectors(0)
                    newLineVectors(1) = trimLine2LineVectors(1)
                Else
                    newLineVectors(0) = trimLine2LineVectors(0)
                    newLineVectors(1) = trimLine1LineVectors(1)
                End If

            ElseIf trimLine1LineVectors(0) IsNot Nothing Then
                'Wenn nur Trimmline 1 verändert hat
                newLineVectors(0) = trimLine1LineVectors(0)
                newLineVectors(1) = trimLine1LineVectors(1)
            ElseIf trimLine2LineVectors(0) IsNot Nothing Then
                'Wenn nur Trimmline 2 verändert hat
                newLineVectors(0) = trimLine2LineVectors(0)
                newLineVectors(1) = trimLine2LineVectors(1)
            Else
                'Wenn beide Linien versucht haben zu trimmen jedoch keine Veränderung möglich -> Beide
                'Bögen weg
                Return isDelete And (leftResult Or rightResult)
            End If
            Return True
        Else
            'Wenn keiner der beiden Funktionen eine Operation ausführen konnte
            Return False
        End If

    End Function

#End Region

End Class
