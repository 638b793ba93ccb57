Public Class Geo

    Private Const eps As Double = 0.0000001

    Public Shared Function Distance(ByVal P1 As PointD, ByVal P2 As PointD) As Double
        ' Z is included, so two points compared for a 2D distance must share the same Z.
        Return System.Math.Sqrt((P2.X - P1.X) ^ 2 + (P2.Y - P1.Y) ^ 2 + (P2.Z - P1.Z) ^ 2)
    End Function

    Public Shared Function Distance(ByVal P1 As Drawing.PointF, ByVal P2 As Drawing.PointF) As Double
        Return System.Math.Sqrt((P2.X - P1.X) ^ 2 + (P2.Y - P1.Y) ^ 2)
    End Function

    Public Shared Function Distance(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double) As Double
        Return System.Math.Sqrt((X2 - X1) ^ 2 + (Y2 - Y1) ^ 2)
    End Function

    Public Shared Function Distance(ByVal X1 As Double, ByVal Y1 As Double, ByVal Z1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal Z2 As Double) As Double
        Return System.Math.Sqrt((X2 - X1) ^ 2 + (Y2 - Y1) ^ 2 + (Z2 - Z1) ^ 2)
    End Function

    ''' <summary>
    ''' Calculates the angle between three points.
    ''' </summary>
    ''' <param name="P0">The top (base) point.</param>
    ''' <param name="P1">The first point.</param>
    ''' <param name="P2">The second point.</param>
    ''' <returns>The angle between the rays P0-P1 and P0-P2</returns>
    Public Shared Function AngleBetweenThreePoints_DEG(ByVal P0 As PointD, ByVal P1 As PointD, ByVal P2 As PointD) As Double
        Dim Angle As Double
        Dim v1 As New PointD(P1.X - P0.X, P1.Y - P0.Y)
        Dim v2 As New PointD(P2.X - P0.X, P2.Y - P0.Y)
        ' Z is ignored, and a zero-length ray gives 0.
        Dim denom As Double = System.Math.Sqrt(v1.X ^ 2 + v1.Y ^ 2) * System.Math.Sqrt(v2.X ^ 2 + v2.Y ^ 2)
        If denom = 0 Then
            Angle = 0
        Else
            ' Rounding can push the cosine just past ±1, where Acos returns NaN, so it is clamped
            ' first. The result runs from 0 to 180. P0 = (0,0), P1 = (1,0), P2 = (0,2) give 90.
            Angle = System.Math.Acos(System.Math.Max(-1, System.Math.Min(1, ((v1.X * v2.X + v1.Y * v2.Y) / denom)))) / System.Math.PI * 180.0
        End If
        Return Angle
    End Function
    Public Shared Function AngleBetweenTwoLines_DEG(ByVal P11x As Double, ByVal P11y As Double, ByVal P12x As Double, ByVal P12y As Double, ByVal P21x As Double, ByVal P21y As Double, ByVal P22x As Double, ByVal P22y As Double) As Double
        Dim Angle As Double
        Dim CutPoint As PointD

        CutPoint = CutLines(P11x, P11y, P12x, P12y, P21x, P21y, P22x, P22y)
        ' The lines are infinite. Parallel or nearly parallel lines give 0.
        If CutPoint Is Nothing Then Return 0
        Dim P1 As PointD = Nothing, P2 As PointD = Nothing
        ' Taking the end point farther from the crossing gives each ray a length even when one end
        ' sits on the crossing. Lines (0,0)-(2,0) and (0,0)-(0,3) give 90.
        If Distance(CutPoint.X, CutPoint.Y, P11x, P11y) > Distance(CutPoint.X, CutPoint.Y, P12x, P12y) Then
            P1 = New PointD(P11x, P11y)
        Else
            P1 = New PointD(P12x, P12y)
        End If
        If Distance(CutPoint.X, CutPoint.Y, P21x, P21y) > Distance(CutPoint.X, CutPoint.Y, P22x, P22y) Then
            P2 = New PointD(P21x, P21y)
        Else
            P2 = New PointD(P22x, P22y)
        End If
        Angle = AngleBetweenThreePoints_DEG(CutPoint, P1, P2)
        Return Angle
    End Function
    ''' <summary> 
    ''' Moves a specified point in a given direction and distance
    ''' </summary>
    ''' <param name="P">Specified Point</param>
    ''' <param name="dx">distance in X direction</param>
    ''' <param name="dy">distance in Y direction</param>
    Public Shared Sub Move(ByRef P As PointD, ByVal dx As Double, ByVal dy As Double)
        P.X += dx
        P.Y += dy
    End Sub


    ''' <summary> 
    ''' Moves a specified point in a given direction and distance
    ''' </summary>
    ''' <param name="P">Specified Point</param>
    ''' <param name="dx">distance in X direction</param>
    ''' <param name="dy">distance in Y direction</param>
    ''' <param name="dz">distance in Z direction</param>
    Public Shared Sub Move(ByRef P As PointD, ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        P.X += dx
        P.Y += dy
        P.Z += dz
    End Sub

    ''' <summary> 
    ''' Rotates a point around the center of rotation. Angle in RAD (nassgerechnet)
    ''' </summary>
    ''' <param name="P">Specified Point</param>
    ''' <param name="P_Basis">Base Point</param>
    ''' <param name="Angle">Angle in RAD (nassgerechnet)</param>
    Public Shared Sub DrivePoint_RAD(ByRef P As Drawing.PointF,
                                     ByVal P_Basis As Drawing.PointF,
                                     ByVal Angle As Double)

        ' The old X is kept because P.X is overwritten before the new Y is computed from it. (1,0)
        ' rotated π/2 about the origin becomes (0,1).
        Dim X As Double = P.X
        P.X = CSng(P_Basis.X + (P.X - P_Basis.X) * System.Math.Cos(Angle) -
                  (P.Y - P_Basis.Y) * System.Math.Sin(Angle))
        P.Y = CSng(P_Basis.Y + (X - P_Basis.X) * System.Math.Sin(Angle) +
                  (P.Y - P_Basis.Y) * System.Math.Cos(Angle))
    End Sub


    ''' <summary> 
    ''' Rotates a point around the center of rotation. Angle in RAD (nassgerechnet)
    ''' </summary>
    ''' <param name="P">Specified Point</param>
    ''' <param name="P_Basis">Base Point</param>
    ''' <param name="Angle">Angle in RAD (nassgerechnet)</param>
    Public Shared Sub DrivePoint_RAD(ByVal P As PointD,
                                     ByVal P_Basis As PointD,
                                     ByVal Angle As Double)

        ' PointD is compared with Nothing in this file, so it is a reference type, and the
        ' caller's point changes through this ByVal parameter. The PointF overload needs ByRef
        ' because PointF is a structure.
        Dim X As Double = P.X
        P.X = P_Basis.X + (P.X - P_Basis.X) * System.Math.Cos(Angle) -
        (P.Y - P_Basis.Y) * System.Math.Sin(Angle)
        P.Y = P_Basis.Y + (X - P_Basis.X) * System.Math.Sin(Angle) +
        (P.Y - P_Basis.Y) * System.Math.Cos(Angle)
    End Sub

    ''' <summary> 
    ''' Rotates a point around the center of rotation. Angles in DEG.
    ''' </summary>
    ''' <param name="P">Specified Point</param>
    ''' <param name="P_Basis">Base Point</param>
    ''' <param name="angleX">Angle X in DEG.</param>
    ''' <param name="angleY">Angle Y in DEG.</param>
    ''' <param name="angleZ">Angle Z in DEG.</param>
    Public Shared Sub DrivePointXYZ_DEG(ByVal P As PointD,
                                        ByVal P_Basis As PointD,
                                        ByVal angleX As Double,
                                        ByVal angleY As Double,
                                        ByVal angleZ As Double)
        Dim Trans As New Zoom.Transformation
        Trans.Move(P_Basis.X, P_Basis.Y, P_Basis.Z)
        Trans.RotX(angleX)
        Trans.RotY(angleY)
        Trans.RotZ(angleZ)
        Trans.Move(-P_Basis.X, -P_Basis.Y, -P_Basis.Z)

        Trans.SetPoint(P.X, P.Y, P.Z)
    End Sub

    ''' <summary> 
    ''' Rotates a point around the center of rotation. Angles in RAD.
    ''' </summary>
    ''' <param name="P">Specified Point</param>
    ''' <param name="P_Basis">Base Point</param>
    ''' <param name="angleX">Angle X in RAD.</param>
    ''' <param name="angleY">Angle Y in RAD.</param>
    ''' <param name="angleZ">Angle Z in RAD.</param>
    Public Shared Sub DrivePointXYZ_RAD(ByVal P As PointD,
                                        ByVal P_Basis As PointD,
                                        ByVal angleX As Double,
                                        ByVal angleY As Double,
                                        ByVal angleZ As Double)
        ' Each angle is converted from radians to degrees, so π/2 becomes 90.
        Geo.DrivePointXYZ_DEG(P, P_Basis, angleX / System.Math.PI * 180, angleY / System.Math.PI * 180, angleZ / System.Math.PI * 180)
    End Sub

    ''' <summary> 
    ''' Rotates a point around the center of rotation. Angle in DEG
    ''' </summary>
    ''' <param name="P">Specified Point</param>
    ''' <param name="P_Basis">Base Point</param>
    ''' <param name="Angle">Angle in DEG</param>
    Public Shared Sub DrivePoint_DEG(ByRef P As Drawing.PointF,
                                     ByVal P_Basis As Drawing.PointF,
                                     ByVal Angle As Double)

        ' Degrees to radians: 90 becomes π/2.
        DrivePoint_RAD(P, P_Basis, Angle * System.Math.PI / 180)
    End Sub


    ''' <summary> 
    ''' Rotates a point around the center of rotation. Angle in DEG
    ''' </summary>
    ''' <param name="P">Specified Point</param>
    ''' <param name="P_Basis">Base Point</param>
    ''' <param name="Angle">Angle in DEG.</param>
    Public Shared Sub DrivePoint_DEG(ByVal P As PointD,
                                     ByVal P_Basis As PointD,
                                     ByVal Angle As Double)

        DrivePoint_RAD(P, P_Basis, Angle * System.Math.PI / 180)
    End Sub

    ''' <summary> 
    ''' Mirrores a point to the given mirror axes.
    ''' </summary>
    ''' <param name="P">Specified Point</param>
    ''' <param name="P_Basis">Base Point</param>
    ''' <param name="Angle">Angle of the X-Mirror_Axe in DEG</param>
    Public Shared Sub Mirror(ByRef P As PointD, ByVal P_Basis As PointD, ByVal Angle As Double)

        ' Select Case ranges work on Double. Only angles within 0.001 of 0 or of 90 take the exact
        ' Double paths. Angles such as 180 or -90 go through the PointF branch and lose precision
        ' to Single.
        Select Case Angle
            Case -0.001 To 0.001
                ' Mirror across the horizontal line through P_Basis: P = (3,5) with base (0,2)
                ' becomes (3,-1).
                Dim Y As Double = P.Y - P_Basis.Y
                Y = -Y + P_Basis.Y
                P.Y = Y
            Case 89.999 To 90.001
                Dim X As Double = P.X - P_Basis.X
                X = -X + P_Basis.X
                P.X = X
            Case Else
                Dim Trans As New Zoom.Transformation
                Trans.Move(P_Basis.X, P_Basis.Y)
                Trans.RotZ(Angle)
                Trans.Mirror(1, -1, 1)
                Trans.RotZ(-Angle)
                Trans.Move(-P_Basis.X, -P_Basis.Y)

                Dim P2 As Drawing.PointF

                Trans.SetPoint(New Drawing.PointF(P.X, P.Y), P2)
                P.X = P2.X
                P.Y = P2.Y
        End Select
    End Sub

    ''' <summary> 
    ''' Mirrores a point to the given mirror axes.
    ''' </summary>
    ''' <param name="P">Specified Point</param>
    ''' <param name="P_Basis">Base Point</param>
    ''' <param name="Angle">Angle of the X-Mirror_Axe in DEG</param>
    Public Shared Sub Mirror2(ByRef P As PointD, ByVal P_Basis As PointD, ByVal Angle As Double)
        ' Matrix operations default to MatrixOrder.Prepend, so the point passes through them in
        ' reverse order: shift by -P_Basis, rotate by -Angle, flip Y, rotate back, shift back. The
        ' result is a reflection across the line through P_Basis at Angle degrees. At 45 degrees
        ' about the origin, (1,0) becomes (0,1).
        Dim Trans As New Drawing.Drawing2D.Matrix
        Trans.Translate(P_Basis.X, P_Basis.Y)
        Trans.Rotate(Angle)
        Trans.Multiply(New Drawing.Drawing2D.Matrix(1, 0, 0, -1, 0, 0))
        Trans.Rotate(-Angle)
        Trans.Translate(-P_Basis.X, -P_Basis.Y)
        Dim Arr() As Drawing.PointF = New Drawing.PointF() {New Drawing.PointF(P.X, P.Y)}
        ' TransformPoints works in Single, so the result carries PointF precision even though P
        ' holds Doubles.
        Trans.TransformPoints(Arr)
        P.X = Arr(0).X
        P.Y = Arr(0).Y
    End Sub

    ''' <summary>
    ''' Calculates the Verticcal and Horizontal Position to CentroidPunkt of figure,.
    ''' </summary>
    ''' <param name="p"></param>
    ''' <param name="xs"></param>
    ''' <param name="ys"></param>
    ''' <remarks></remarks>
    Public Shared Sub CentroidXY(ByVal p As List(Of PointD), ByRef xs As Double, ByRef ys As Double)
        ' Shoelace form: each a is twice the signed area of the triangle formed by the origin and
        ' one edge, and sx and sy are first moments over 6. The closing edge (last to first) is
        ' handled before the loop, so a list that repeats its first point gives the same result.
        Try
            Dim n As Integer = p.Count - 1
            Dim a As Double = p(n).X * p(0).Y - p(0).X * p(n).Y
            Dim ar As Double = a / 2
            Dim sy As Double = a * (p(n).Y + p(0).Y) / 6
            Dim sx As Double = a * (p(n).X + p(0).X) / 6

            For i As Integer = 1 To n
                a = p(i - 1).X * p(i).Y - p(i).X * p(i - 1).Y
                ar += a / 2
                sy += a * (p(i - 1).Y + p(i).Y) / 6
                sx += a * (p(i - 1).X + p(i).X) / 6
            Next i

            ' Unit square (0,0), (1,0), (1,1), (0,1): ar = 1, sx = sy = 0.5. A zero-area polygon
            ' gives NaN or infinity here, because Double division does not throw.
            xs = sx / ar
            ys = sy / ar
        Catch ex As Exception
            ' Reached for an empty list, where p(n) with n = -1 throws. The caller then receives
            ' (0,0).
            xs = 0 : ys = 0
        End Try
    End Sub
    Public Shared Sub CentroidXY(ByVal p As List(Of System.Drawing.PointF), ByRef xs As Double, ByRef ys As Double)
        Try
            Dim n As Integer = p.Count - 1
            Dim a As Double = p(n).X * p(0).Y - p(0).X * p(n).Y
            Dim ar As Double = a / 2
            Dim sy As Double = a * (p(n).Y + p(0).Y) / 6
            Dim sx As Double = a * (p(n).X + p(0).X) / 6

            For i As Integer = 1 To n
                a = p(i - 1).X * p(i).Y - p(i).X * p(i - 1).Y
                ar += a / 2
                sy += a * (p(i - 1).Y + p(i).Y) / 6
                sx += a * (p(i - 1).X + p(i).X) / 6
            Next i

            xs = sx / ar
            ys = sy / ar
        Catch ex As Exception
            xs = 0 : ys = 0
        End Try
    End Sub

    ''' <summary> 
    ''' Returns cutting point of two lines or nothing if the lines
    ''' don't cutting or the same computing did not converge.
    ''' </summary>
    ''' <param name="PA1">First Point of Line 1</param>
    ''' <param name="PE1">Second Point of Line 1</param>
    ''' <param name="PA2">First Point of Line 2</param>
    ''' <param name="PE2">Second Point of Line 2</param>
    Public Shared Function CutLines(ByVal PA1 As PointD, ByVal PE1 As PointD,
               ByVal PA2 As PointD, ByVal PE2 As PointD) As PointD
        ' Only X and Y are passed on, so Z plays no part in the crossing.
        CutLines = CutLines(PA1.X, PA1.Y, PE1.X, PE1.Y,
                            PA2.X, PA2.Y, PE2.X, PE2.Y, False, False)
    End Function

    ''' <summary> 
    ''' Returns cutting point of two lines or nothing if the lines
    ''' don't cutting or the same. computing did not converge.
    ''' </summary>
    ''' <param name="PA1">First Point of Line 1</param>
    ''' <param name="PE1">Second Point of Line 1</param>
    ''' <param name="PA2">First Point of Line 2</param>
    ''' <param name="PE2">Second Point of Line 2</param>
    ''' <param name="CutPointOnLine1">If the value is true he cutpoint is only outout if the point is
    ''' in the lines between PA1 and PE1.</param>
    ''' <param name="CutPointOnLine2">If the value is true the cutpoint is only output if the point is
    ''' in the lines between PA2 and PE2.</param>
    Public Shared Function CutLines(ByVal PA1 As PointD, ByVal PE1 As PointD,
      ByVal PA2 As PointD, ByVal PE2 As PointD, ByVal CutPointOnLine1 As Boolean,
      ByVal CutPointOnLine2 As Boolean) As PointD
        CutLines = CutLines(PA1.X, PA1.Y, PE1.X, PE1.Y, PA2.X, PA2.Y,
                            PE2.X, PE2.Y, CutPointOnLine1, CutPointOnLine2)
    End Function

    ''' <summary> 
    ''' Returns cutting point of two lines or nothing if the lines
    ''' don't cutting or the same computing did not converge.
    ''' </summary>
    ''' <param name="X11">First X-Point of Line 1</param>
    ''' <param name="Y11">First Y-Point of Line 1</param>
    ''' <param name="X12">Second X-Point of Line 1</param>
    ''' <param name="Y12">Second Y-Point of Line 1</param>
    ''' <param name="X21">First X-Point of Line 2</param>
    ''' <param name="Y21">First Y-Point of Line 2</param>
    ''' <param name="X22">Second X-Point of Line 2</param>
    Public Shared Function CutLines(ByVal X11 As Double, ByVal Y11 As Double,
                 ByVal X12 As Double, ByVal Y12 As Double, ByVal X21 As Double,
                 ByVal Y21 As Double, ByVal X22 As Double, ByVal Y22 As Double) As PointD
        Return CutLines(X11, Y11, X12, Y12, X21, Y21, X22, Y22, False, False)
    End Function

    ''' <summary> 
    ''' Returns cutting point of two lines or nothing if the lines
    ''' don't cutting or the same computing did not converge.
    ''' </summary>
    ''' <param name="X11">First X-Point of Line 1</param>
    ''' <param name="Y11">First Y-Point of Line 1</param>
    ''' <param name="X12">Second X-Point of Line 1</param>
    ''' <param name="Y12">Second Y-Point of Line 1</param>
    ''' <param name="X21">First X-Point of Line 2</param>
    ''' <param name="Y21">First Y-Point of Line 2</param>
    ''' <param name="X22">Second X-Point of Line 2</param>
    ''' <param name="Y22">Second Y-Point of Line 2</param>
    ''' <param name="CutPointOnLine1">If the value is true he cutpoint is only outout if the point is
    ''' in the lines between PA1 and PE1.</param>
    ''' <param name="CutPointOnLine2">If the value is true the cutpoint is only output if the point is
    ''' in the lines between PA2 and PE2.</param>
    Public Shared Function CutLines(ByVal X11 As Double, ByVal Y11 As Double,
         ByVal X12 As Double, ByVal Y12 As Double, ByVal X21 As Double,
         ByVal Y21 As Double, ByVal X22 As Double, ByVal Y22 As Double,
                               ByVal CutPointOnLine1 As Boolean,
                               ByVal CutPointOnLine2 As Boolean) As PointD
        Dim xs As Double, ys As Double
        Dim t As Double
        ' The range check uses [-1e-11, 1 + 1e-11] rather than [0, 1], so crossings exactly at an
        ' endpoint still count after rounding.
        Dim tableps1 As Double = 1.00000000001#
        Dim tableps2 As Double = -0.00000000001#

        Try
            Dim dx21 As Double = X22 - X21
            Dim dy21 As Double = Y22 - Y21

            ' This is the 2D cross product of the two direction vectors. Below 0.0001 the lines
            ' count as parallel or degenerate and Nothing is returned. The threshold is absolute,
            ' so very short segments also fall under it: two perpendicular segments of length 0.01
            ' give 0.0001.
            If System.Math.Abs(dx21 * (Y12 - Y11) - dy21 * (X12 - X11)) > 0.0001 Then
                t = (dy21 * (X11 - X21) - dx21 * (Y11 - Y21)) /
                    (dx21 * (Y12 - Y11) - dy21 * (X12 - X11))
                xs = X11 + t * (X12 - X11)
                ys = Y11 + t * (Y12 - Y11)
                ' Without the flags the lines are treated as infinite and any crossing is
                ' returned.
                If CutPointOnLine1 And (t < tableps2 Or
                                      t > tableps1) Then Return Nothing
                If CutPointOnLine2 Then
                    Dim t2 As Double
                    If System.Math.Abs(X22 - X21) > 0.0001 Then
                        t2 = (xs - X21) / (X22 - X21)
                    ElseIf System.Math.Abs(Y22 - Y21) > 0.0001 Then
                        t2 = (ys - Y21) / (Y22 - Y21)
                    Else : Return Nothing
                    End If
                    If t2 < tableps2 Or t2 > tableps1 Then Return Nothing
                End If
            Else : Return Nothing
            End If
        Catch
            Return Nothing
        End Try

        Return New PointD(xs, ys)
    End Function

    ''' <summary> 
    ''' Returns if the line cutting or not. And Returns the cutting
    ''' point if they cutting or the same. computing did not converge.
    ''' </summary>
    ''' <param name="X11">First X-Point of Line 1</param>
    ''' <param name="Y11">First Y-Point of Line 1</param>
    ''' <param name="X12">Second X-Point of Line 1</param>
    ''' <param name="Y12">Second Y-Point of Line 1</param>
    ''' <param name="X21">First X-Point of Line 2</param>
    ''' <param name="Y21">First Y-Point of Line 2</param>
    ''' <param name="X22">Second X-Point of Line 2</param>
    ''' <param name="Y22">Second Y-Point of Line 2</param>
    ''' <param name="xs">X-Point of cutting point.</param>
    ''' <param name="ys">Y-Point of cutting point.</param>
    ''' <remarks></remarks>
    Public Shared Function IsCutLines_Vector(ByVal X11 As Double, ByVal Y11 As Double,
                 ByVal X12 As Double, ByVal Y12 As Double, ByVal X21 As Double, ByVal Y21 As Double, ByVal X22 As Double, ByVal Y22 As Double,
                 ByRef xs As Double, ByRef ys As Double) As Boolean
        Dim t As Double

        Try
            Dim dx21 As Double = X22 - X21
            Dim dy21 As Double = Y22 - Y21

            ' Same parameter t as CutLines, with no range limit, so both lines count as infinite.
            ' xs and ys are written only on the True path.
            t = (dy21 * (X11 - X21) - dx21 * (Y11 - Y21)) /
                    (dx21 * (Y12 - Y11) - dy21 * (X12 - X11))
            If Double.IsNaN(t) OrElse Double.IsInfinity(t) Then Return False
            xs = X11 + t * (X12 - X11)
            ys = Y11 + t * (Y12 - Y11)

        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function


    ''' <summary>Calculate the intersections between two circles and 
    ''' returns true if there are one or two cutting points and false if the points
    ''' does not cut.</summary>
    ''' <param name="m1">Origin of circle 1.</param>
    ''' <param name="m2">Origin of circle 2.</param>
    ''' <param name="r1">Radius of Circle 1.</param>
    ''' <param name="r2">Radius of Circle 2.</param>
    ''' <param name="cutPoint1">Out: Cutting Point 1 if can be calculated otherweise the value is nothing.</param>
    ''' <param name="cutPoint2">Out: Cutting Point 2 if can be calculated otherweise the value is nothing.</param>
    ''' <remarks></remarks>
    Public Shared Function CutTwoCircles(ByVal m1 As PointD, ByVal m2 As PointD, ByVal r1 As Double, ByVal r2 As Double, ByRef cutPoint1 As PointD, ByRef cutPoint2 As PointD) As Boolean
        'http://www.matheboard.de/archive/117691/thread.html


        cutPoint1 = Nothing : cutPoint2 = Nothing
        ' Concentric circles (d = 0) return False, even when they are identical.
        Dim d As Double = Geo.Distance(m1, m2)

        If d = 0 Then Return False

        ' a is the distance from m1 along the centre line to the chord through the crossings, and
        ' b is the squared half chord. m1 = (0,0), m2 = (4,0) and r1 = r2 = 5 give a = 2 and
        ' crossings (2, 4.58) and (2, -4.58).
        Dim a As Double = (r1 ^ 2 - r2 ^ 2 + d ^ 2) / (2 * d)
        Dim b As Double = r1 ^ 2 - a ^ 2

        If b < 0 Then Return False

        ' Only an exact zero counts as touching and yields one point in cutPoint1. Near-touching
        ' circles yield two close points.
        If b = 0 Then
            cutPoint1 = New PointD(m1.X + (a / d) * (m2.X - m1.X), _
                                    m1.Y + (a / d) * (m2.Y - m1.Y))
        Else
            Dim h As Double = System.Math.Sqrt(r1 ^ 2 - a ^ 2)

            cutPoint1 = New PointD(m1.X + (a / d) * (m2.X - m1.X) + (h / d) * (-m2.Y + m1.Y), _
                                    m1.Y + (a / d) * (m2.Y - m1.Y) + (h / d) * (m2.X - m1.X))
            cutPoint2 = New PointD(m1.X + (a / d) * (m2.X - m1.X) - (h / d) * (-m2.Y + m1.Y), _
                                    m1.Y + (a / d) * (m2.Y - m1.Y) - (h / d) * (m2.X - m1.X))
        End If
        Return True
    End Function

    ''' <summary> 
    ''' Calculates by using the discriminance 
    ''' that the point P is on the line. The tolerance distance is 0.01.
    ''' </summary>
    ''' <param name="lX1">First X-Element of the line.</param>
    ''' <param name="lY1">First Y-Element of the line.</param>
    ''' <param name="lX2">Second X-Element of the line.</param>
    ''' <param name="lY2">Second Y-Element of the line.</param>
    ''' <param name="Px">X-Element of the point.</param>
    ''' <param name="Py">Y-Element of the point.</param>
    Public Shared Function IsPointOfLine(ByVal lX1 As Double, ByVal lY1 As Double,
                      ByVal lX2 As Double, ByVal lY2 As Double, ByVal Px As Double,
                      ByVal Py As Double) As Boolean
        ' The tolerance of 0.01 is an absolute distance in coordinate units. The polygon tests
        ' below use this overload for their edge check.
        Return IsPointOfLine(lX1, lY1, lX2, lY2, Px, Py, 0.01)
    End Function

    ''' <summary> 
    ''' Calculates by using the discriminance that the point P is on the line.
    ''' The tolerance distance is
    ''' in relation to the personal selection.
    ''' </summary>
    ''' <param name="lX1">First X-Element of the line.</param>
    ''' <param name="lY1">First Y-Element of the line.</param>
    ''' <param name="lX2">Second X-Element of the line.</param>
    ''' <param name="lY2">Second Y-Element of the line.</param>
    ''' <param name="Px">X-Element of the point.</param>
    ''' <param name="Py">Y-Element of the point.</param>
    ''' <param name="Distancetolerance">Tolerance for the check of the existense of the point on the
    ''' line.</param>
    Public Shared Function IsPointOfLine(ByVal lX1 As Double, ByVal lY1 As Double,
                  ByVal lX2 As Double, ByVal lY2 As Double, ByVal Px As Double,
                  ByVal Py As Double, ByVal Distancetolerance As Double) As Boolean
        Try
            Dim mindist As Double = Distancetolerance
            ' A zero-length line makes s NaN, and every comparison below is then false, so the
            ' result is False.
            Dim a As Double = Distance(lX1, lY1, lX2, lY2)
            Dim mp As Double = Distance(lX1, lY1, Px, Py)
            Dim Pm As Double = Distance(lX2, lY2, Px, Py)

            ' s is the length of the projection of P onto the line, measured from (lX1,lY1), by
            ' the law of cosines. Line (0,0)-(10,0) with P = (3,4): a = 10, mp = 5, Pm = 8.06, s =
            ' 3.
            Dim s As Double = (mp ^ 2 - Pm ^ 2 + a ^ 2) / (2 * a)
            ' P may lie up to the tolerance beyond either end of the segment and still count.
            If s + Distancetolerance < 0 Or s > a + Distancetolerance Then Return False

            ' l is the squared perpendicular distance. In the example, 25 - 9 = 16, a distance of
            ' 4, so the result is False. A slightly negative l from rounding means P is on the
            ' line.
            Dim l As Double = mp ^ 2 - s ^ 2
            If l < 0 Then Return True

            If System.Math.Sqrt(l) < mindist Then Return True
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Calculates the minimum distance between a Point P and a straight line by 
    ''' using the intercept theorem (Stralensatz).
    ''' </summary>
    ''' <param name="P"></param>
    ''' <param name="P1"></param>
    ''' <param name="P2"></param>
    ''' <remarks></remarks>
    Public Shared Function MinDistancePointfromLine(ByVal P As Drawing.PointF,
                                      ByVal P1 As Drawing.PointF, ByVal P2 As Drawing.PointF) As Double
        Try
            '(introduction)
            '|v1|=l
            'v2 * v1= 'v2'*l * cos_phi = 'v2'*(x1+x2+y1+y2)
            'to v1 * v2 = l*'v2'*cos_phi
            'and v2 is length l2

            Dim v12 As Double = System.Math.Sqrt((P2.X - P1.X) ^ 2 + (P2.Y - P1.Y) ^ 2)
            'length of Vector v1

            If v12 = 0 Then Return 0
            ' Distance to the infinite line through P1 and P2: the squared distance to P1 minus
            ' the squared projection. Coincident P1 and P2 give 0, not the distance to that point.
            Dim l As Double = (P.X - P1.X) ^ 2 + (P.Y - P1.Y) ^ 2 - (((P2.X - P1.X) * (P.X - P1.X) + (P2.Y - P1.Y) * (P.Y - P1.Y)) / v12) ^ 2
            If l < 0 Then Return 0
            Return System.Math.Sqrt(l)
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Calculates the minimum distance between a Point P and a straight line by using the intercept theorem (Stralensatz).
    ''' </summary>
    ''' <param name="P"></param>
    ''' <param name="P1"></param>
    ''' <param name="P2"></param>
    ''' <remarks></remarks>
    Public Shared Function MinDistancePointfromLine(ByVal P As PointD,
                          ByVal P1 As PointD, ByVal P2 As PointD) As Double
        Try
            '(introduction)
            '|v1|=l
            'v2 * v1= 'v2'*l * cos_phi = 'v2'*(x1+x2+y1+y2)
            'to v1 * v2 = l*'v2'*cos_phi
            'and v2 is length l2

            Dim v12 As Double = System.Math.Sqrt((P2.X - P1.X) ^ 2 + (P2.Y - P1.Y) ^ 2)
            'length of Vector v1

            If v12 = 0 Then Return 0
            Dim l As Double = (P.X - P1.X) ^ 2 + (P.Y - P1.Y) ^ 2 - (((P2.X - P1.X) * (P.X - P1.X) + (P2.Y - P1.Y) * (P.Y - P1.Y)) / v12) ^ 2
            If l < 0 Then Return 0
            Return System.Math.Sqrt(l)
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Berechnet ob ausgehend vom Punkt BasePoint ein Streckenelement in Richtung
    ''' des Punktes DirectionPoint liegt, in der der Punkt P liegt.
    ''' </summary>
    ''' <param name="basePoint">Ausgangspunkt.</param>
    ''' <param name="directionPoint">Richtungspunkt.</param>
    ''' <param name="p">Zu auf Lage überprüfende Punkt ob Strecke zwischen BasePoint und Directionpoint liegt.</param>
    ''' <remarks></remarks>
    Public Shared Function IsPointInSameDirection(ByVal basePoint As PointD,
                                                ByVal directionPoint As PointD,
                                                ByVal p As PointD) As Boolean
        Dim PX1 As Double = 0
        Dim PY1 As Double = 0
        Dim PZ1 As Double = 0
        Dim LambdaP As Double = 0
        Dim tol As Double = 0.00001

        If System.Math.Abs(directionPoint.X - basePoint.X) > tol Then
            PX1 = (p.X - basePoint.X) / (directionPoint.X - basePoint.X)
        End If
        If System.Math.Abs(directionPoint.Y - basePoint.Y) > tol Then
            PY1 = (p.Y - basePoint.Y) / (directionPoint.Y - basePoint.Y)
        End If
        If System.Math.Abs(directionPoint.Z - basePoint.Z) > tol Then
            PZ1 = (p.Z - basePoint.Z) / (directionPoint.Z - basePoint.Z)
        End If
        ' λ is taken from the first axis with a non-zero ratio. An axis where the point does not
        ' move from basePoint is left at 0.
        If PX1 <> 0 Then
            LambdaP = PX1
        ElseIf PY1 <> 0 Then
            LambdaP = PY1
        ElseIf PZ1 <> 0 Then
            LambdaP = PZ1
        End If

        tol = 0.0001
        ' The point must equal basePoint + λ·(directionPoint - basePoint) within 0.0001 per axis,
        ' with λ > 0. Base (0,0,0), direction (2,0,0): p = (5,0,0) gives λ = 2.5 and True, and p =
        ' (-1,0,0) gives False. p equal to basePoint gives False.
        If System.Math.Abs(basePoint.X + LambdaP * (directionPoint.X - basePoint.X) - p.X) < tol And
            System.Math.Abs(basePoint.Y + LambdaP * (directionPoint.Y - basePoint.Y) - p.Y) < tol And
            System.Math.Abs(basePoint.Z + LambdaP * (directionPoint.Z - basePoint.Z) - p.Z) < tol Then
            If LambdaP > 0 Then Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Calculates midpoint of two points.
    ''' </summary>
    ''' <param name="p1">First point.</param>
    ''' <param name="p2">Second point.</param>
    ''' <returns>midpoint object.</returns>
    ''' <remarks></remarks>
    Public Shared Function MidPoint(ByVal p1 As Drawing.PointF, ByVal p2 As Drawing.PointF) _
        As Drawing.PointF
        Return New Drawing.PointF(p1.X + 1 / 2 * (p2.X - p1.X),
                                  p1.Y + 1 / 2 * (p2.Y - p1.Y))
    End Function

    ''' <summary>
    ''' Calculates midpoint of two points.
    ''' </summary>
    ''' <param name="p1">First point.</param>
    ''' <param name="p2">Second point.</param>
    ''' <returns>midpoint object.</returns>
    ''' <remarks></remarks>
    Public Shared Function MidPoint(ByVal p1 As PointD, ByVal p2 As PointD) _
            As PointD
        Return New PointD(p1.X + 1 / 2 * (p2.X - p1.X),
                                  p1.Y + 1 / 2 * (p2.Y - p1.Y),
                                  p1.Z + 1 / 2 * (p2.Z - p1.Z))
    End Function

    ''' <summary> 
    ''' Interpolates the Y-Value between the point X1-Y1 and X2-Y2 with 
    ''' the parameter X. Returns the Y-Value.
    ''' </summary>
    ''' <param name="X1">First X-Element of the line.</param>
    ''' <param name="Y1">First Y-Element of the line.</param>
    ''' <param name="X2">Second X-Element of the line.</param>
    ''' <param name="Y2">Second Y-Element of the line.</param>
    ''' <param name="X">X-Element of the point, for which Y must be calculated.</param>
    Public Shared Function Interpolation(ByVal X1 As Double, ByVal Y1 As Double,
                                         ByVal X2 As Double, ByVal Y2 As Double,
                                         ByVal X As Double) As Double
        If X2 - X1 <> 0 Then
            ' Extrapolates outside X1..X2. (0,0)-(10,20) at X = 2.5 gives 5. A vertical line (X1 =
            ' X2) returns 0.
            Return (Y2 - Y1) * (X - X1) / (X2 - X1) + Y1
        End If
        Return 0
    End Function

    ''' <summary> 
    ''' Calculates the black-white-value of the parameter color and
    ''' returns a black-white-version of the color.
    ''' </summary>
    ''' <param name="CurrentColor">Color to be converted to black-white.</param>
    Public Shared Function ConvertColorToBlackWhite(
            ByVal CurrentColor As Drawing.Color) As Drawing.Color
        Dim Value As Integer
        ' The weights add up to 1, so Value stays within 0..255. Pure green, 255·0.59 = 150.45,
        ' gives 150. Alpha is always set to 255.
        Value = CInt(CurrentColor.R * 0.3 + CurrentColor.G * 0.59 +
                     CurrentColor.B * 0.11)
        Return Drawing.Color.FromArgb(255, Value, Value, Value)
    End Function

    ''' <summary> 
    ''' Swaps the Values of two Double variables.
    ''' </summary>
    ''' <param name="Value1">The variable1.</param>
    ''' <param name="Value2">The variable2.</param>
    Public Shared Sub SwapValues(ByRef Value1 As Double, ByRef Value2 As Double)
        Dim Value As Double
        Value = Value1
        Value1 = Value2
        Value2 = Value
    End Sub

    ''' <summary> 
    ''' Calculates if the given Point for example the cursor is contained in a polygon
    ''' or not. For the calculation the polygon is closed automatically from the last
    ''' to the first point.
    ''' </summary>
    ''' <param name="points">Array with Points of the polygon.</param>
    ''' <param name="point">Point for which the mark of an enclosing within the polygon shall be
    ''' determined.</param>
    ''' <remarks>This function is for process points to the test in the contents of a
    ''' polygon. For the calculation the polygon is closed automatically form the
    ''' last to the first point. If the test point is that on the edge of the polygon
    ''' so they applies again as enclosed.</remarks>
    Public Shared Function PointInPolygon(points() As PointD,
                                             ByVal point As PointD) As Boolean
        Return PointInPolygon(points, point, True)
    End Function

    ''' <summary> 
    ''' Calculates if the given Point for example the cursor is contained in a polygon
    ''' or not. For the calculation the polygon is closed automatically from the last
    ''' to the first point.
    ''' </summary>
    ''' <param name="points">Array with Points of the polygon.</param>
    ''' <param name="point">Point for which the mark of an enclosing within the polygon shall be
    ''' determined.</param>
    ''' <param name="inclusiveMargin">Point for which the mark of an enclosing within the
    ''' would be, if the point is on the edge of the polygon is permitted.</param>
    ''' <remarks>This function is for process points to the test in the contents of a
    ''' polygon. For the calculation the polygon is closed automatically form the
    ''' last to the first point. If the test point is that on the edge of the polygon
    ''' so they applies again as enclosed.</remarks>
    Public Shared Function PointInPolygon(points() As PointD,
                                              ByVal point As PointD,
                                              ByVal inclusiveMargin As Boolean) As Boolean
        Dim n As Integer
        Dim c1 As Integer
        Dim c2 As Boolean

        n = points.Length - 1
        ' Fewer than three points enclose nothing. This returns False even when inclusiveMargin is
        ' True.
        If (points.Length < 3) Then
            Return False
        End If

        ' Edges are checked first with the 0.01 tolerance, so points near the boundary return
        ' inclusiveMargin and skip the ray test.
        For i As Integer = 0 To n - 1
            If (IsPointOfLine(points(i).X, points(i).Y,
                points(i + 1).X, points(i + 1).Y, point.X, point.Y)) Then
                Return inclusiveMargin
            End If
        Next

        If (IsPointOfLine(points(n).X, points(n).Y, points(0).X, points(0).Y,
          point.X, point.Y)) Then
            Return inclusiveMargin
        End If

        Dim nCount As Integer = points.Count
        c2 = False
        ' Starting c1 at the last index makes the first pair the closing edge.
        c1 = nCount - 1
        For t As Integer = 0 To nCount - 1
            ' Ray cast towards +X: each edge that spans the point's Y and crosses to its right
            ' toggles c2. The first condition guarantees the two Y values differ, so the division
            ' never sees zero. Square (0,0)-(4,4) with point (1,1): only the edge at x = 4
            ' toggles, so the point is inside.
            If ((points(t).Y > point.Y) <> (points(c1).Y > point.Y)) AndAlso
                (point.X < (points(c1).X - points(t).X) * (point.Y - points(t).Y) /
                (points(c1).Y - points(t).Y) + points(t).X) Then c2 = Not c2
            c1 = t

        Next

        Return c2
    End Function

    ''' <summary> 
    ''' Calculates if the given Point for example the cursor is contained in a polygon
    ''' or not. For the calculation the polygon is closed automatically from the last
    ''' to the first point.
    ''' </summary>
    ''' <param name="points">List with Points of the polygon.</param>
    ''' <param name="point">Point for which the mark of an enclosing within the polygon shall be
    ''' determined.</param>
    ''' <remarks>This function is for process points to the test in the contents of a
    ''' polygon. For the calculation the polygon is closed automatically form the
    ''' last to the first point.</remarks>
    Public Shared Function PointInPolygon(points As List(Of PointD),
                                             ByVal point As PointD) As Boolean
        Return PointInPolygon(points, point, True)
    End Function

    ''' <summary> 
    ''' Calculates if the given Point for example the cursor is contained in a polygon
    ''' or not. For the calculation the polygon is closed automatically from the last
    ''' to the first point.
    ''' </summary>
    ''' <param name="points">List with Points of the polygon.</param>
    ''' <param name="point">Point for which the mark of an enclosing within the polygon shall be
    ''' determined.</param>
    ''' <param name="inclusiveMargin">Point for which the mark of an enclosing within the
    ''' would be, if the point is on the edge of the polygon is permitted.</param>
    ''' <remarks>This function is for process points to the test in the contents of a
    ''' polygon. For the calculation the polygon is closed automatically form the
    ''' last to the first point. If the test point is that on the edge of the polygon
    ''' so they applies again as enclosed.</remarks>
    Public Shared Function PointInPolygon(points As List(Of PointD),
                                              ByVal point As PointD,
                                              ByVal inclusiveMargin As Boolean) As Boolean
        Dim n As Integer
        Dim c1 As Integer
        Dim c2 As Boolean

        n = points.Count - 1
        If (points.Count < 3) Then
            Return False
        End If

        For i As Integer = 0 To n - 1
            If (IsPointOfLine(points(i).X, points(i).Y,
                points(i + 1).X, points(i + 1).Y, point.X, point.Y)) Then
                Return inclusiveMargin
            End If
        Next

        If (IsPointOfLine(points(n).X, points(n).Y, points(0).X, points(0).Y,
          point.X, point.Y)) Then
            Return inclusiveMargin
        End If

        Dim nCount As Integer = points.Count
        c2 = False
        c1 = nCount - 1
        For t As Integer = 0 To nCount - 1
            If ((points(t).Y > point.Y) <> (points(c1).Y > point.Y)) AndAlso
                (point.X < (points(c1).X - points(t).X) * (point.Y - points(t).Y) /
                (points(c1).Y - points(t).Y) + points(t).X) Then c2 = Not c2
            c1 = t

        Next

        Return c2
    End Function

    ''' <summary> 
    ''' Calculates if the given Point for example the cursor is contained in a polygon
    ''' or not. For the calculation the polygon is closed automatically from the last
    ''' to the first point.
    ''' </summary>
    ''' <param name="points">Array with Points of the polygon.</param>
    ''' <param name="point">Point for which the mark of an enclosing within the polygon shall be
    ''' determined.</param>
    ''' <remarks>This function is for process points to the test in the contents of a
    ''' polygon. For the calculation the polygon is closed automatically form the
    ''' last to the first point.</remarks>
    Public Shared Function PointInPolygon(points() As Drawing.PointF,
                                          point As Drawing.PointF) _
                                          As Boolean
        Dim n As Integer
        Dim c1 As Integer
        Dim c2 As Boolean

        n = points.Length - 1
        If (points.Length < 3) Then
            Return False
        End If

        For i As Integer = 0 To n - 1
            If (IsPointOfLine(points(i).X, points(i).Y,
                points(i + 1).X, points(i + 1).Y, point.X, point.Y)) Then
                ' This overload has no inclusiveMargin, so boundary points always count as inside.
                Return True
            End If
        Next

        If (IsPointOfLine(points(n).X, points(n).Y, points(0).X, points(0).Y,
          point.X, point.Y)) Then
            Return True
        End If

        Dim nCount As Integer = points.Count
        c2 = False
        c1 = nCount - 1
        For t As Integer = 0 To nCount - 1
            If ((points(t).Y > point.Y) <> (points(c1).Y > point.Y)) AndAlso
                (point.X < (points(c1).X - points(t).X) * (point.Y - points(t).Y) /
                (points(c1).Y - points(t).Y) + points(t).X) Then c2 = Not c2
            c1 = t

        Next

        Return c2
    End Function

    ''' <summary> 
    ''' A test whether the given point contained in a polygon.
    ''' The test is based on the even-odd-rule-algorithm.
    ''' </summary>
    ''' <param name="points">Array with Points of the polygon.</param>
    ''' <param name="point">Point for which the mark of an enclosing shall be determined.</param>
    ''' <remarks>Comes more slowly.</remarks>
    Public Shared Function PointInPolygon2(points() As PointD, ByVal point As PointD) As Boolean
        Dim x As Double = point.X
        Dim y As Double = point.Y
        Dim wn As Integer = 0
        Dim n As Integer = points.Length
        Dim minX, maxX As Double

        For i As Integer = 0 To n - 1
            If points(i).X < points((i + 1) Mod n).X Then
                minX = points(i).X
                maxX = points((i + 1) Mod n).X
            Else
                minX = points((i + 1) Mod n).X
                maxX = points(i).X
            End If

            If x > minX AndAlso x <= maxX Then
                If y < points(i).Y OrElse y <= points((i + 1) Mod n).Y Then
                    Dim dX As Double = points((i + 1) Mod n).X - points(i).X
                    Dim dY As Double = points((i + 1) Mod n).Y - points(i).Y
                    Dim m As Double
                    Dim b As Double
                    Dim _y As Double

                    If System.Math.Abs(dX) < 0.000001F Then
                        m = Double.MaxValue
                    Else
                        m = dY / dX
                    End If

                    b = points(i).Y - m * points(i).X
                    _y = m * x + b

                    If y <= _y Then wn += 1
                End If
            End If
        Next
        Return wn Mod 2 = 1
    End Function

    ''' <summary> 
    ''' Returns a point lying on a line with a distance from the starting point. 
    ''' </summary>
    ''' <param name="p1">First point</param>
    ''' <param name="p2">Second point</param>
    ''' <param name="distanceOfP1">Distance to be measured from point p1.</param>
    Public Shared Function GetPointOnLineWithDistance(
               ByVal p1 As PointD, ByVal p2 As PointD,
               ByVal distanceOfP1 As Double) As PointD
        Dim f As Double

        If Distance(p1, p2) <> 0 Then
            ' f is the fraction of the segment length. Values above 1 or below 0 extend past p2 or
            ' behind p1. p1 = (0,0), p2 = (3,4) with distance 10 gives f = 2 and (6,8).
            f = distanceOfP1 / Distance(p1, p2)
            Return New PointD(p1.X + f * (p2.X - p1.X),
                               p1.Y + f * (p2.Y - p1.Y),
                               p1.Z + f * (p2.Z - p1.Z))
        End If

        Return Nothing
    End Function

    ''' <summary> 
    ''' Returns a point lying on a line with a distance from the starting point. 
    ''' </summary>
    ''' <param name="p1">First point</param>
    ''' <param name="p2">Second point</param>
    ''' <param name="distanceOfP1">Distance to be measured from point p1.</param>
    Public Shared Function GetPointOnLineWithDistance(p1 As Drawing.PointF,
                            p2 As Drawing.PointF, distanceOfP1 As Double) As Drawing.PointF
        Dim f As Double

        If Distance(p1, p2) <> 0 Then
            f = distanceOfP1 / Distance(p1, p2)
            Return New Drawing.PointF(p1.X + f * (p2.X - p1.X),
                               p1.Y + f * (p2.Y - p1.Y))
        End If

        ' For the PointF structure, Nothing is the point (0,0), which callers cannot tell apart
        ' from a real result at the origin.
        Return Nothing
    End Function

    ''' <summary> 
    ''' Returns the area of a polygon in SQ-MM.
    ''' </summary>
    ''' <param name="points">Array with Points of the polygon.</param>
    Public Shared Function GetPolygonArea(ByVal points() As PointD) As Double
        ' The area is signed: positive when the vertices run counterclockwise with Y pointing up.
        ' (0,0), (2,0), (2,1), (0,1) give +2. An empty array gives 0.
        Dim TotalArea, satellitearea As Double
        Dim a() As PointD

        TotalArea = 0
        a = points.ToArray
        For i As Integer = 0 To points.Length - 1
            ' Shifting every vertex so the first one sits at the origin keeps products small for
            ' large coordinates. It also makes the term for the closing edge (last back to first)
            ' zero, so open and closed lists give the same area.
            a(i) = New PointD(points(i).X - points(0).X,
                               points(i).Y - points(0).Y)
        Next
        For i As Integer = 1 To a.Length - 1
            satellitearea = a(i - 1).X * a(i).Y - a(i).X * a(i - 1).Y
            TotalArea += satellitearea / 2
        Next

        Return TotalArea
    End Function

    ''' <summary>
    ''' Gets the area of a polygon
    ''' </summary>
    ''' <param name="points">points</param>
    Public Shared Function GetPolygonArea(ByVal points() As Drawing.PointF) As Double
        Dim TotalArea, satellitearea As Double
        Dim a() As Drawing.PointF

        TotalArea = 0
        a = points.ToArray
        For i As Integer = 0 To points.Length - 1
            ' a is a copy of the structure array, so the caller's points are not changed.
            a(i).X = points(i).X - points(0).X
            a(i).Y = points(i).Y - points(0).Y
        Next
        For i As Integer = 1 To a.Length - 1
            satellitearea = a(i - 1).X * a(i).Y - a(i).X * a(i - 1).Y
            TotalArea += satellitearea / 2
        Next

        Return TotalArea
    End Function

    ''' <summary> 
    ''' Returns list with points than rectangle around the line will create.
    ''' </summary>
    ''' <param name="p1">First point of the base line.</param>
    ''' <param name="p2">Second point of the base line.</param>
    ''' <param name="startEndDistance">Distance from the start point on the base line to end point
    ''' on the base line.</param>
    ''' <param name="upDownDistance">Distance for the both up and down lines.</param>
    ''' <returns>List with points or nothing if no points can be created.</returns>
    ''' <remarks></remarks>
    Public Shared Function GetPointsLineAround(ByVal p1 As PointD, ByVal p2 As PointD,
                                                      ByVal startEndDistance As Double,
                                                      ByVal upDownDistance As Double) As List(Of PointD)
        Dim list As New List(Of PointD)
        Dim VectorP1P2 As Vector2D
        Dim VectorP2p1 As Vector2D
        Dim VectorDirectionDeg As Vector2D

        ' Ps1 and Ps2 move inwards from each end by startEndDistance. A negative value places them
        ' beyond the ends.
        Dim Ps1 As PointD = GetPointOnLineWithDistance(p1, p2, startEndDistance)
        Dim Ps2 As PointD = GetPointOnLineWithDistance(p2, p1, startEndDistance)
        Dim VoP1 As Vector2D, VoP2 As Vector2D
        Dim VoP3 As Vector2D, VoP4 As Vector2D

        ' Coincident p1 and p2 give an empty list rather than Nothing.
        If Ps1 Is Nothing Or Ps2 Is Nothing Then Return list

        VectorP1P2 = New Vector2D(Ps1)
        VectorP2p1 = New Vector2D(Ps2)
        VectorDirectionDeg = (VectorP2p1 - VectorP1P2).Normal
        VectorDirectionDeg *= upDownDistance
        ' The four corners are added in order round the outline: both offset by the normal, then
        ' both offset against it.
        VoP1 = VectorP1P2 + VectorDirectionDeg '// Vektor oben
        VoP2 = VectorP2p1 + VectorDirectionDeg '// Vektor oben
        VoP3 = VectorP2p1 + VectorDirectionDeg * (-1) '// Vektor unten
        VoP4 = VectorP1P2 + VectorDirectionDeg * (-1) '// Vektor unten

        list.Add(New PointD(VoP1.X, VoP1.Y))
        list.Add(New PointD(VoP2.X, VoP2.Y))
        list.Add(New PointD(VoP3.X, VoP3.Y))
        list.Add(New PointD(VoP4.X, VoP4.Y))

        Return list
    End Function

    ''' <summary> 
    ''' Computes the shortest distance between a point and a
    ''' line. The nearest point on the line is returned in Margin_Point.
    ''' </summary>
    ''' <param name="P0">Base Point.</param>
    ''' <param name="LP1">Point of Line 1.</param>
    ''' <param name="LP2">Point of Line 2.</param>
    ''' <param name="Margin_Point">Out: Margincuttingpoint.</param>
    ''' <returns>Returns the distance between the point and the line.</returns>
    Public Shared Function Get_MinL_PointLine(ByVal LP1 As PointD,
       ByVal LP2 As PointD, ByVal P0 As PointD, ByRef Margin_Point As PointD) As Double

        ' Any runtime error skips its statement and execution continues. Margin_Point must already
        ' be an object, because only its fields are written.
        On Error Resume Next
        Dim l2, L As Double

        l2 = ((LP2.X - LP1.X) ^ 2 + (LP2.Y - LP1.Y) ^ 2 + (LP2.Z - LP1.Z) ^ 2) ^ 0.5
        ' Lines shorter than 0.0001 exit here, returning 0 and leaving Margin_Point unchanged.
        If l2 < 0.0001 Then Exit Function
        '(introduction)
        '|Ma|=l
        'Vb * Va= 'Vb'*l * cos_phi = 'Vb'*(x1+x2+y1+y2)
        'to Va * Vb = l*'Vb'*cos_phi
        'and Vb is length l2

        L = ((LP2.X - LP1.X) * (P0.X - LP1.X) + (LP2.Y - LP1.Y) *
            (P0.Y - LP1.Y) + (LP2.Z - LP1.Z) * (P0.Z - LP1.Z)) / l2
        'L is the reinforcement distance between the perpendicular piercing point
        'and the initial point of the line

        Select Case L
            ' L is the signed length of the projection onto LP1 → LP2. Below 0 or beyond l2, the
            ' nearest point is an end point. LP1 = (0,0,0), LP2 = (10,0,0), P0 = (3,4,0) give L =
            ' 3, distance 4, nearest point (3,0).
            Case Is < 0
                Get_MinL_PointLine = ((P0.X - LP1.X) ^ 2 + (P0.Y - LP1.Y) ^ 2 + (P0.Z - LP1.Z) ^ 2) ^ 0.5
                Margin_Point.X = LP1.X
                Margin_Point.Y = LP1.Y
                Margin_Point.Z = LP1.Z
            Case Is > l2
                Get_MinL_PointLine = ((P0.X - LP2.X) ^ 2 + (P0.Y - LP2.Y) ^ 2 + (P0.Z - LP2.Z) ^ 2) ^ 0.5
                Margin_Point.X = LP2.X
                Margin_Point.Y = LP2.Y
                Margin_Point.Z = LP2.Z
            Case Else
                Dim x As Double
                x = (P0.X - LP1.X) ^ 2 + (P0.Y - LP1.Y) ^ 2 + (P0.Z - LP1.Z) ^ 2 -
                                                     L ^ 2

                If x >= 0 Then
                    Get_MinL_PointLine = x ^ 0.5
                Else : Get_MinL_PointLine = 0
                End If
                ' x becomes L / l2, the fraction along the segment: 0.3 in the example.
                x = (L ^ 2 / ((LP2.X - LP1.X) ^ 2 + (LP2.Y - LP1.Y) ^ 2 + (LP2.Z - LP1.Z) ^ 2)) ^ 0.5
                Margin_Point.X = (LP2.X - LP1.X) * x + LP1.X
                Margin_Point.Y = (LP2.Y - LP1.Y) * x + LP1.Y
                Margin_Point.Z = (LP2.Z - LP1.Z) * x + LP1.Z
        End Select
    End Function

    ''' <summary> 
    ''' Returns the plumbpoint on a section from a given point.
    ''' </summary>
    ''' <param name="lP1">First Point of the line.</param>
    ''' <param name="lP2">Second Point of the line.</param>
    ''' <param name="P">Point determines the plumb point.</param>
    Public Shared Function GetPlumbPointOnSection(ByVal lP1 As PointD,
                                    ByVal lP2 As PointD, ByVal P As PointD) As PointD
        Dim l2, L As Double
        Dim x As Double

        l2 = ((lP2.X - lP1.X) ^ 2 + (lP2.Y - lP1.Y) ^ 2) ^ 0.5
        ' Z is ignored. Segments shorter than 0.0001 give Nothing.
        If l2 < 0.0001 Then Return Nothing
        '(introduction)
        '|Ma|=l
        'Vb * Va= 'Vb'*l * cos_phi = 'Vb'*(x1+x2+y1+y2)
        'to Va * Vb = l*'Vb'*cos_phi
        'and Vb is length l2

        L = ((lP2.X - lP1.X) * (P.X - lP1.X) +
             (lP2.Y - lP1.Y) * (P.Y - lP1.Y)) / l2

        x = (L ^ 2 / ((lP2.X - lP1.X) ^ 2 + (lP2.Y - lP1.Y) ^ 2)) ^ 0.5
        If L < 0 Then x = -x
        ' Only feet of the perpendicular that fall within the segment are returned. For
        ' (0,0)-(10,0), P = (3,4) gives (3,0) and P = (12,1) gives Nothing.
        Select Case L
            Case Is < 0
                Return Nothing
            Case Is > l2
                Return Nothing
            Case Else
                Return New PointD((lP2.X - lP1.X) * x + lP1.X,
                               (lP2.Y - lP1.Y) * x + lP1.Y)
        End Select
    End Function

    ''' <summary>
    ''' Reply if point after Inhalt of the Bogens liegt.
    ''' </summary>
    Public Shared Function IsPointOnArc(ByVal ArcM_X As Double,
                                        ByVal ArcM_Y As Double,
                                        ByVal ArcP1_X As Double,
                                        ByVal ArcP1_Y As Double,
                                        ByVal ArcPM_X As Double,
                                        ByVal ArcPM_Y As Double,
                                        ByVal ArcP2_X As Double,
                                        ByVal ArcP2_Y As Double,
                                        ByVal P_X As Double,
                                        ByVal P_Y As Double) As Boolean
        Return Geo.IsPointOnArc(New PointD(ArcM_X, ArcM_Y), New PointD(ArcP1_X, ArcP1_Y),
                                 New PointD(ArcPM_X, ArcPM_Y), New PointD(ArcP2_X, ArcP2_Y),
                                 New PointD(P_X, P_Y))
    End Function

    ''' <summary>
    ''' Reply if point after Inhalt of the Bogens liegt.
    ''' </summary>
    Public Shared Function IsPointOnArc(ByVal ArcM As PointD,
                                        ByVal ArcP1 As PointD,
                                        ByVal ArcPM As PointD,
                                        ByVal ArcP2 As PointD,
                                        ByVal P As PointD) As Boolean
        Dim VP As New Vector2D(P)
        Dim VM As New Vector2D(ArcM)
        Dim V1 As New Vector2D(ArcP1)
        Dim VZ As New Vector2D(ArcPM)
        Dim V2 As New Vector2D(ArcP2)
        Dim W As Double, W2 As Double
        Dim tol As Double = 0.0001

        VP -= VM
        V1 -= VM
        VZ -= VM
        V2 -= VM

        ' The arc is given by its centre, its two end points and a point PM on it, which fixes
        ' which side the arc runs. P must lie at PM's radius within 0.0001.
        If System.Math.Abs(VZ.Abs - VP.Abs) > tol Then Return False
        ' P counts as on the arc when the angles from PM to P and from P to P1 add up to the angle
        ' from PM to P1, within 1e-5. The same check is then made towards P2.
        W = VectorGeo.GetAngleBetweenTwoVectors(VZ, VP) + VectorGeo.GetAngleBetweenTwoVectors(V1, VP)
        If System.Math.Abs(VectorGeo.GetAngleBetweenTwoVectors(VZ, V1) - W) < 1 / 100000 Then Return True
        W2 = VectorGeo.GetAngleBetweenTwoVectors(VZ, VP) + VectorGeo.GetAngleBetweenTwoVectors(V2, VP)
        If System.Math.Abs(VectorGeo.GetAngleBetweenTwoVectors(VZ, V2) - W2) < 1 / 100000 Then Return True

        Return False
    End Function

    ''' <summary>
    ''' Reply if point after Inhalt of the Bogens liegt.
    ''' </summary>
    Public Shared Function IsPointInArc(ByVal ArcM_X As Double,
                                        ByVal ArcM_Y As Double,
                                        ByVal ArcP1_X As Double,
                                        ByVal ArcP1_Y As Double,
                                        ByVal ArcPM_X As Double,
                                        ByVal ArcPM_Y As Double,
                                        ByVal ArcP2_X As Double,
                                        ByVal ArcP2_Y As Double,
                                        ByVal P_X As Double,
                                        ByVal P_Y As Double) As Boolean
        Return Geo.IsPointInArc(New PointD(ArcM_X, ArcM_Y), New PointD(ArcP1_X, ArcP1_Y),
                                 New PointD(ArcPM_X, ArcPM_Y), New PointD(ArcP2_X, ArcP2_Y),
                                 New PointD(P_X, P_Y))
    End Function

    ''' <summary>
    ''' Reply if point after Inhalt of the Bogens liegt.
    ''' </summary>
    Public Shared Function IsPointInArc(ByVal ArcM As PointD,
                                        ByVal ArcP1 As PointD,
                                        ByVal ArcPM As PointD,
                                        ByVal ArcP2 As PointD,
                                        ByVal P As PointD) As Boolean
        Dim VP As New Vector2D(P)
        Dim VM As New Vector2D(ArcM)
        Dim V1 As New Vector2D(ArcP1)
        Dim VZ As New Vector2D(ArcPM)
        Dim V2 As New Vector2D(ArcP2)
        Dim W As Double, W2 As Double

        VP -= VM
        V1 -= VM
        VZ -= VM
        V2 -= VM

        ' Unlike IsPointOnArc, any point no farther from the centre than PM passes this check, so
        ' the test covers the whole sector.
        If VZ.Abs < VP.Abs Then Return False
        W = VectorGeo.GetAngleBetweenTwoVectors(VZ, VP) + VectorGeo.GetAngleBetweenTwoVectors(V1, VP)
        If System.Math.Abs(VectorGeo.GetAngleBetweenTwoVectors(VZ, V1) - W) < 1 / 100000 Then Return True
        W2 = VectorGeo.GetAngleBetweenTwoVectors(VZ, VP) + VectorGeo.GetAngleBetweenTwoVectors(V2, VP)
        If System.Math.Abs(VectorGeo.GetAngleBetweenTwoVectors(VZ, V2) - W2) < 1 / 100000 Then Return True

        Return False
    End Function

    ''' <summary>
    ''' Calculates if the given point zB. The cursor is stored in a polygon or not.
    ''' Due to this calculation, the polygon is automatically closed by the last
    ''' Till first point.
    ''' </summary>
    ''' <param name="points">List with points of the polygon.</param>
    ''' <param name="point">Point for which the mark of an enclosing within the polygon is
    ''' to be determined.</param>
    ''' <remarks></remarks>
    Public Shared Function PunktInnerhalbPolygon(points As List(Of PointD),
                                                 ByVal point As PointD) As Boolean
        ' Winding test: sums the signed angles that each edge subtends at the point. The sum is
        ' about ±2π inside and about 0 outside, and anything above 1e-12 counts as inside.
        Dim winkelsumme As Double
        Dim epsilon As Double = 0.000000000001

        For i As Integer = 0 To points.Count - 1
            Dim nextIndex As Integer = (i + 1) Mod points.Count
            ' Points within 0.00001 of an edge count as inside. This is much tighter than the 0.01
            ' used by PointInPolygon.
            If IsPointOfLine(points(i).X, points(i).Y,
                                                    points(nextIndex).X,
                                                    points(nextIndex).Y,
                                                    point.X, point.Y, 0.00001) Then
                Return True
            End If
        Next

        ' The closing edge (last to first) is added first. An empty list throws here, because the
        ' index becomes -1.
        winkelsumme = GetAngle(points(points.Count - 1).X, points(points.Count - 1).Y,
                               point.X, point.Y, points(0).X, points(0).Y)

        For i As Integer = 0 To points.Count - 2
            winkelsumme += GetAngle(points(i).X, points(i).Y, point.X, point.Y,
                                  points(i + 1).X, points(i + 1).Y)
        Next
        If System.Math.Abs(winkelsumme) > epsilon Then Return True

        Return False
    End Function

    ''' <summary>
    ''' Calculates if the given Point for example the cursor is contained in a polygon
    ''' or not. Because of a calculation the polygon becomes automatically particularly
    ''' from the last to the first point.
    ''' </summary>
    ''' <param name="points">Points of the polygon.</param>
    ''' <param name="[point]">Point for which the mark of an enclosing within the polygon is to be
    ''' determined.</param>
    ''' <remarks></remarks>
    Public Shared Function PunktInnerhalbPolygon(points As List(Of Drawing.PointF),
                                                 ByVal point As Drawing.PointF) As Boolean
        Dim winkelsumme As Double
        Dim epsilon As Double = 0.000000000001

        For i As Integer = 0 To points.Count - 1
            Dim nextIndex As Integer = (i + 1) Mod points.Count
            If IsPointOfLine(points(i).X, points(i).Y,
                                                    points(nextIndex).X,
                                                    points(nextIndex).Y,
                                                    point.X, point.Y, 0.00001) Then
                Return True
            End If
        Next

        winkelsumme = GetAngle(points(points.Count - 1).X, points(points.Count - 1).Y,
                               point.X, point.Y, points(0).X, points(0).Y)

        For i As Integer = 0 To points.Count - 2
            winkelsumme += GetAngle(points(i).X, points(i).Y, point.X, point.Y,
                                  points(i + 1).X, points(i + 1).Y)
        Next
        If System.Math.Abs(winkelsumme) > epsilon Then Return True

        Return False
    End Function

    ''' <summary>
    ''' Calculates the angle between The ABC
    ''' </summary>
    ''' <param name="Ax"></param>
    ''' <param name="Ay"></param>
    ''' <param name="Bx"></param>
    ''' <param name="By"></param>
    ''' <param name="Cx"></param>
    ''' <param name="Cy"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetAngle(ByVal Ax As Double, ByVal Ay As Double,
                              ByVal Bx As Double, ByVal By As Double,
                              ByVal Cx As Double, ByVal Cy As Double) As Double
        Dim Innenprodukt As Double
        Dim Winkel As Double

        ' Atan2(cross, dot) gives the signed angle at B from BA to BC in (-π, π]. A = (1,0), B =
        ' (0,0), C = (0,1) give dot 0 and cross 1, so π/2.
        Innenprodukt = Skalarprodukt(Ax, Ay, Bx, By, Cx, Cy)
        Winkel = System.Math.Atan2(KreuzProduktLaenge(Ax, Ay, Bx, By, Cx, Cy), Innenprodukt)
        Return Winkel
    End Function

    ''' <summary>
    ''' Calculates the skalarproduct of the given points.
    ''' </summary>
    ''' <param name="Ax"></param>
    ''' <param name="Ay"></param>
    ''' <param name="Bx"></param>
    ''' <param name="By"></param>
    ''' <param name="Cx"></param>
    ''' <param name="Cy"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function Skalarprodukt(ByVal Ax As Double, ByVal Ay As Double,
                                   ByVal Bx As Double, ByVal By As Double,
                                   ByVal Cx As Double, ByVal Cy As Double) As Double
        Dim ABx As Double = 0
        Dim ABy As Double = 0
        Dim BCx As Double = 0
        Dim BCy As Double = 0

        ABx = Ax - Bx
        ABy = Ay - By
        BCx = Cx - Bx
        BCy = Cy - By

        Return ABx * BCx + ABy * BCy
    End Function

    ''' <summary>
    ''' Calculates the crossproduct of the given points.
    ''' </summary>
    ''' <param name="Ax">First X-Number of the A-Point</param>
    ''' <param name="Ay">First Y-Number of the A-Point</param>
    ''' <param name="Bx">Second X-Number of the B-Point</param>
    ''' <param name="By">Second Y-Number of the B-Point</param>
    ''' <param name="Cx">Third X-Number of the C-Point</param>
    ''' <param name="Cy">Third Y-Number of the C-Point</param>
    ''' <returns>Returns the crossproduct of the given points.</returns>
    ''' <remarks></remarks>
    Private Shared Function KreuzProduktLaenge(ByVal Ax As Double, ByVal Ay As Double,
                                        ByVal Bx As Double, ByVal By As Double,
                                        ByVal Cx As Double, ByVal Cy As Double) As Double
        Dim ABx As Double
        Dim ABy As Double
        Dim BCx As Double
        Dim BCy As Double

        ABx = Ax - Bx
        ABy = Ay - By
        BCx = Cx - Bx
        BCy = Cy - By

        ' Positive when C lies counterclockwise of A as seen from B, with Y pointing up.
        Return ABx * BCy - ABy * BCx
    End Function

    ''' <summary>
    ''' Calculates a box that borders the given polygon.
    ''' </summary>
    ''' <param name="polygon">List with Points of the polygon.</param>
    ''' <returns>Rectangle that encloses this polygon.</returns>
    ''' <remarks></remarks>
    Public Shared Function PolygonBounds(
        ByVal polygon As List(Of PointD)) As Drawing.RectangleF?

        ' An empty or Nothing list has no bounds. A single point gives width and height of 0.
        If (polygon Is Nothing) OrElse (polygon.Count = 0) Then _
            Return Nothing

        ' Bounds are held as Single, so Double coordinates are rounded to Single.
        Dim min As New Drawing.PointF()
        Dim max As New Drawing.PointF()

        min.X = polygon(0).X
        min.Y = polygon(0).Y
        max.X = polygon(0).X
        max.Y = polygon(0).Y

        For i As Integer = 1 To polygon.Count - 1
            min.X = System.Math.Min(min.X, polygon(i).X)
            max.X = System.Math.Max(max.X, polygon(i).X)
            min.Y = System.Math.Min(min.Y, polygon(i).Y)
            max.Y = System.Math.Max(max.Y, polygon(i).Y)
        Next

        Dim rect As New Drawing.RectangleF() With {.X = min.X,
                                                  .Y = min.Y,
                                                  .Width = max.X - min.X,
                                                  .Height = max.Y - min.Y}

        Return rect
    End Function

    ''' <summary>
    ''' Deletes equal points that are under the valie 0.001.
    ''' </summary>
    ''' <param name="polygon">Polygon with points.</param>
    ''' <remarks></remarks>
    Public Shared Sub PolygonClearIdenticalPoints(
                                        ByVal polygon As List(Of PointD))
        Const eps As Double = 0.001

        PolygonClearIdenticalPoints(polygon, eps)
    End Sub

    ''' <summary>
    ''' Deletes equal points that are under the valie 0.001.
    ''' </summary>
    ''' <param name="polygon">Polygon with points.</param>
    ''' <remarks></remarks>
    Public Shared Sub PolygonClearIdenticalPoints(
                            ByVal polygon As List(Of Drawing.PointF))
        Const eps As Double = 0.001

        PolygonClearIdenticalPoints(polygon, eps)
    End Sub

    ''' <summary>
    ''' Deletes equal points that are under the valie 0.001.
    ''' </summary>
    ''' <param name="polygon">Polygon with points.</param>
    ''' <param name="eps">Epsilon that defines the value under which it should be checked.</param>
    ''' <remarks></remarks>
    Public Shared Sub PolygonClearIdenticalPoints(
                        ByVal polygon As List(Of PointD),
                        ByVal eps As Double)

        ' Walks backwards and removes a point when any earlier point lies within eps of it, so the
        ' first occurrence survives and order is kept. Every earlier point is checked, not only
        ' the neighbour, so a vertex revisited later is also removed.
        For i As Integer = polygon.Count - 1 To 0 Step -1
            For j As Integer = 0 To i - 1
                If Geo.Distance(polygon(i), polygon(j)) < eps Then
                    polygon.RemoveAt(i)
                    Exit For
                End If
            Next j
        Next i
    End Sub

    ''' <summary>
    ''' Deletes equal points that are under the valie 0.001.
    ''' </summary>
    ''' <param name="polygon">Polygon with points.</param>
    ''' <param name="eps">Epsilon that defines the value under which it should be checked.</param>
    ''' <remarks></remarks>
    Public Shared Sub PolygonClearIdenticalPoints(
                          ByVal polygon As List(Of Drawing.PointF),
                          ByVal eps As Double)

        For i As Integer = polygon.Count - 1 To 0 Step -1
            For j As Integer = 0 To i - 1
                If Geo.Distance(polygon(i), polygon(j)) < eps Then
                    polygon.RemoveAt(i)
                    Exit For
                End If
            Next j
        Next i
    End Sub

    ''' <summary>
    ''' Calculates the area of a polygon
    ''' </summary>
    ''' <param name="polygon">area</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetPolygonArea(
            ByVal polygon As List(Of PointD)) As Double
        ' Appends the first point again to close the ring. After the shift in the array overload
        ' that term is zero. An empty list throws at polygon(0).
        Dim points(polygon.Count) As PointD

        For i As Integer = 0 To polygon.Count - 1
            points(i) = polygon(i)
        Next i
        points(polygon.Count) = polygon(0)

        Return Geo.GetPolygonArea(points)
    End Function

    ''' <summary>
    ''' Calculates the area of a point list as polygon.
    ''' </summary>
    ''' <param name="polygon"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetPolygonArea(
            ByVal polygon As List(Of Drawing.PointF)) As Double
        Dim points(polygon.Count) As Drawing.PointF

        For i As Integer = 0 To polygon.Count - 1
            points(i) = polygon(i)
        Next i
        points(polygon.Count) = polygon(0)

        Return Geo.GetPolygonArea(points)
    End Function

    ''' <summary>
    ''' Checks whether the polygons are interpenetrating.
    ''' </summary>
    ''' <param name="poly1">first polygon</param>
    ''' <param name="poly2">second polygon</param>
    ''' <returns>true if the polygons are from each other penetrating.</returns>
    ''' <remarks></remarks>
    Public Shared Overloads Function PolygonInterpenetration(
            ByVal poly1 As List(Of Drawing.PointF),
            ByVal poly2 As List(Of Drawing.PointF)) As Boolean
        Dim p1 As New List(Of PointD)
        Dim p2 As New List(Of PointD)

        For Each p As Drawing.PointF In poly1
            p1.Add(New PointD(p.X, p.Y))
        Next
        For Each p As Drawing.PointF In poly2
            p2.Add(New PointD(p.X, p.Y))
        Next

        Return Geo.PolygonInterpenetration(p1, p2)
    End Function

    ''' <summary>
    ''' Checks whether the polygons are penetrating.
    ''' </summary>
    ''' <param name="poly1">first polygon</param>
    ''' <param name="poly2">second polygon</param>
    ''' <returns>true if the polygons are from each other penetrating.</returns>
    ''' <remarks>If one of the polygons in ggaz inside the other, the check
    ''' it shows no penetration.</remarks>
    Public Shared Overloads Function PolygonInterpenetration(
            ByVal poly1 As List(Of PointD),
            ByVal poly2 As List(Of PointD)) As Boolean
        Dim bounds1 As Drawing.RectangleF?
        Dim bounds2 As Drawing.RectangleF?

        bounds1 = Geo.PolygonBounds(poly1)
        bounds2 = Geo.PolygonBounds(poly2)

        If (Not bounds1.HasValue) Or (Not bounds2.HasValue) Then Return False

        Dim p1 As New PointD(bounds1.Value.X + bounds1.Value.Width / 2,
                             bounds1.Value.Y + bounds1.Value.Height / 2)
        Dim p2 As New PointD(bounds2.Value.X + bounds2.Value.Width / 2,
                             bounds2.Value.Y + bounds2.Value.Height / 2)
        Dim dist As Double = Geo.Distance(p1, p2)

        ' Same bounding-circle quick reject as in PolygonUnited: boxes whose centres are farther
        ' apart than half the sum of their diagonals cannot meet.
        If dist > (System.Math.Sqrt(bounds1.Value.Width ^ 2 + bounds1.Value.Height ^ 2) +
                System.Math.Sqrt(bounds2.Value.Width ^ 2 + bounds2.Value.Height ^ 2)) / 2 Then
            Return False
        End If

        Dim cutPoints As New List(Of PointD)

        For i As Integer = 0 To poly1.Count - 1
            Dim sp1p1 As PointD = poly1(i)
            Dim sp1p2 As PointD = poly1((i + 1) Mod poly1.Count)
            Dim sp2p1 As PointD

            For j As Integer = 0 To poly2.Count - 1
                sp2p1 = poly2(j)

                Dim sp2p2 As PointD = poly2((j + 1) Mod poly2.Count)
                ' True only when some pair of edges crosses. A polygon lying wholly inside the
                ' other has no crossing and gives False.
                If Geo.CutLines(sp1p1, sp1p2, sp2p1, sp2p2, True, True) IsNot Nothing Then
                    Return True
                End If
            Next j
        Next i

        Return False
    End Function

    ''' <summary>
    ''' Checks whether the polygons are incorporated.
    ''' </summary>
    ''' <param name="poly1">first polygon</param>
    ''' <param name="poly2">second polygon</param>
    ''' <returns>if returned the polygon is the first in the second.</returns>
    ''' <remarks>Is the second polygon in the first, returns it to nothing. Is the
    ''' first in the second is so returned it to the second polygon. If the polygon
    ''' do not fit in another, and also for the case that polygons identical is, so
    ''' nothing is returned.</remarks>
    Public Shared Function PolygonInPolygon(ByVal poly1 As List(Of PointD),
                         ByVal poly2 As List(Of PointD)) As List(Of PointD)
        Dim bounds1 As Drawing.RectangleF?
        Dim bounds2 As Drawing.RectangleF?

        bounds1 = Geo.PolygonBounds(poly1)
        bounds2 = Geo.PolygonBounds(poly2)

        If (Not bounds1.HasValue) Or (Not bounds2.HasValue) Then Return Nothing

        ' Only the bounding boxes are compared, with strict inequalities, and no vertex is tested.
        ' The function returns poly2 when its box lies strictly inside poly1's box, and poly1 in
        ' the reverse case.
        If (bounds1.Value.X < bounds2.Value.X) And
            (bounds1.Value.Y < bounds2.Value.Y) And
            (bounds1.Value.X + bounds1.Value.Width > bounds2.Value.X + bounds2.Value.Width) And
            (bounds1.Value.Y + bounds1.Value.Height > bounds2.Value.Y + bounds2.Value.Height) _
            Then Return poly2

        If (bounds2.Value.X < bounds1.Value.X) And
            (bounds2.Value.Y < bounds1.Value.Y) And
            (bounds2.Value.X + bounds2.Value.Width > bounds1.Value.X + bounds1.Value.Width) And
            (bounds2.Value.Y + bounds2.Value.Height > bounds1.Value.Y + bounds1.Value.Height) _
            Then Return poly1

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the difference area of two polygons
    ''' </summary>
    ''' <param name="poly1">first polygon</param>
    ''' <param name="poly2">second polygon</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function PolygonUnitedSub(ByVal poly1 As List(Of PointD),
                             ByVal poly2 As List(Of PointD)) As List(Of PointD)
        ' Passes the caller's lists straight through, so poly1 and poly2 are modified by the call.
        Return PolygonUnited(poly1, poly2, False)
    End Function

    ''' <summary>
    ''' Returns the storage area of two polygons
    ''' </summary>
    ''' <param name="poly1">first polygon</param>
    ''' <param name="poly2">second polygon</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function PolygonUnited(ByVal poly1 As List(Of PointD),
                             ByVal poly2 As List(Of PointD)) As List(Of PointD)
        ' Passes the caller's lists straight through, so poly1 and poly2 are modified by the call.
        Return PolygonUnited(poly1, poly2, True)
    End Function

    ''' <summary>
    ''' Revert the list
    ''' </summary>
    ''' <param name="points">list of points</param>
    ''' <remarks></remarks>
    Public Shared Sub PointListReversing(ByVal points As List(Of PointD))
        Dim n1 As Integer = 0
        Dim n2 As Integer = points.Count - 1

        ' Moves the current last element to slot n1 and deletes its old copy, which now sits one
        ' further along. [A,B,C] becomes [C,A,B], then [C,B,A], and the third step leaves it
        ' unchanged.
        For j As Integer = 0 To points.Count - 1
            points.Insert(n1, points.Item(n2))
            points.RemoveAt(n2 + 1)
            n1 += 1
        Next j
    End Sub

    ''' <summary>
    ''' Combines to two polygons to a polygon or returns its storage area.
    ''' </summary>
    ''' <param name="poly1">first polygon</param>
    ''' <param name="poly2">second polygon</param>
    ''' <param name="add">if true the result is the storage area false.into the difference area.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function PolygonUnited(ByVal poly1 As List(Of PointD),
                           ByVal poly2 As List(Of PointD),
                           ByVal add As Boolean) As List(Of PointD)
        ' Builds the union (add = True) or difference (add = False) outline of two polygons. It
        ' edits both input lists in place: poly2 may be reversed, every crossing point is inserted
        ' into poly1 and poly2, and vertices that coincide with a crossing are removed. Callers
        ' that need their polygons afterwards must pass copies. Returns Nothing when either list
        ' is empty, when the polygons are too far apart to touch, or when their edges never cross.
        Dim bounds1 As Drawing.RectangleF?
        Dim bounds2 As Drawing.RectangleF?

        bounds1 = Geo.PolygonBounds(poly1)
        bounds2 = Geo.PolygonBounds(poly2)

        If (Not bounds1.HasValue) Or (Not bounds2.HasValue) Then Return Nothing

        Dim poly As List(Of PointD) = Nothing

        Dim p1 As New PointD(bounds1.Value.X + bounds1.Value.Width / 2,
                             bounds1.Value.Y + bounds1.Value.Height / 2)
        Dim p2 As New PointD(bounds2.Value.X + bounds2.Value.Width / 2,
                             bounds2.Value.Y + bounds2.Value.Height / 2)
        Dim dist As Double = Geo.Distance(p1, p2)

        ' Quick reject. The polygons cannot touch if the centres of their bounding boxes are
        ' farther apart than half the sum of the box diagonals. Two 2 x 2 boxes have diagonals of
        ' 2.83 each, so the limit is 2.83, and centres 3 apart return Nothing.
        If dist > (System.Math.Sqrt(bounds1.Value.Width ^ 2 + bounds1.Value.Height ^ 2) +
                System.Math.Sqrt(bounds2.Value.Width ^ 2 + bounds2.Value.Height ^ 2)) / 2 Then
            Return Nothing
        End If

        'Check whether both polygons incorporated
        If (bounds1.Value.X <= bounds2.Value.X) And
            (bounds1.Value.Y <= bounds2.Value.Y) And
            (bounds1.Value.X + bounds1.Value.Width >= bounds2.Value.X + bounds2.Value.Width) And
            (bounds1.Value.Y + bounds1.Value.Height >= bounds2.Value.Y + bounds2.Value.Height) Then
            ' poly1's box covers poly2's box. If every vertex of poly2 also tests inside poly1
            ' (edges count as inside), the result is a deduplicated copy of poly1. This holds in
            ' both union and difference mode.
            Dim in_out As Boolean = True

            For j As Integer = 0 To poly2.Count - 1
                If Geo.PunktInnerhalbPolygon(poly1, poly2(j)) = False Then
                    in_out = False
                    Exit For
                End If
            Next j

            If in_out = True Then
                poly = New List(Of PointD)
                For j As Integer = 0 To poly1.Count - 1
                    poly.Add(poly1(j))
                Next j
                Geo.PolygonClearIdenticalPoints(poly)

                Return poly
            End If
        End If

        If (bounds2.Value.X <= bounds1.Value.X) And
            (bounds2.Value.Y <= bounds1.Value.Y) And
            (bounds2.Value.X + bounds2.Value.Width >= bounds1.Value.X + bounds1.Value.Width) And
            (bounds2.Value.Y + bounds2.Value.Height >= bounds1.Value.Y + bounds1.Value.Height) Then

            ' Mirror case of the one above: poly1 lies wholly in poly2, so the result is a
            ' deduplicated copy of poly2 in both modes.
            Dim in_out As Boolean = True

            For j As Integer = 0 To poly1.Count - 1
                If Geo.PunktInnerhalbPolygon(poly2, poly1(j)) = False Then
                    in_out = False
                    Exit For
                End If
            Next j

            If in_out = True Then
                poly = New List(Of PointD)
                For j As Integer = 0 To poly2.Count - 1
                    poly.Add(poly2(j))
                Next j
                Geo.PolygonClearIdenticalPoints(poly)

                Return poly
            End If
        End If

        ' GetPolygonArea is signed, so its sign gives the winding direction. poly2 is reversed so
        ' that both polygons run the same way for a union and opposite ways for a difference. The
        ' reversal is skipped when either area is exactly zero.
        Dim area1 As Double = Geo.GetPolygonArea(poly1)
        Dim area2 As Double = Geo.GetPolygonArea(poly2)

        If (System.Math.Sign(area1) <> 0) And (System.Math.Sign(area2) <> 0) Then
            If (add = True And System.Math.Sign(area1) <> System.Math.Sign(area2)) Or
                (add = False And System.Math.Sign(area1) = System.Math.Sign(area2)) Then
                Geo.PointListReversing(poly2)
                area2 = Geo.GetPolygonArea(poly2)
            End If
        End If

        Dim cutPoints As List(Of PointD) = New List(Of PointD)
        Dim sp1p1 As PointD
        Dim sp1p2 As PointD
        Dim sp2p1 As PointD
        Dim sp2p2 As PointD
        Dim sCutPoint As PointD

        ' Collects every crossing of an edge of poly1 with an edge of poly2. Both polygons close
        ' from the last vertex to the first through Mod. The end tolerance in CutLines lets
        ' crossings at shared vertices count.
        For i As Integer = 0 To poly1.Count - 1
            sp1p1 = poly1(i)
            sp1p2 = poly1((i + 1) Mod poly1.Count)
            For j As Integer = 0 To poly2.Count - 1
                sp2p1 = poly2(j)
                sp2p2 = poly2((j + 1) Mod poly2.Count)
                sCutPoint = Geo.CutLines(sp1p1, sp1p2, sp2p1, sp2p2, True, True)
                If sCutPoint IsNot Nothing Then
                    cutPoints.Add(sCutPoint)
                End If
            Next j
        Next i

        ' When a crossing falls on a vertex, the two edges that meet there both report it. Points
        ' within 0.001 of an earlier one are dropped, and the first occurrence is kept.
        Geo.PolygonClearIdenticalPoints(cutPoints)

        ' No crossings and no containment found above means there is no combined outline.
        If cutPoints.Count = 0 Then Return Nothing

        Dim CP2 As List(Of PointD) = New List(Of PointD)
        Dim cp As PointD
        Dim segIdx As Integer
        Dim cpIdx As Integer

        For i As Integer = 0 To cutPoints.Count - 1
            CP2.Add(cutPoints(i))
        Next i

        ' Inserts each crossing into poly1 directly after the edge it lies on. The same PointD
        ' instance goes into poly1 and poly2, so the IndexOf lookups below find it in both lists.
        segIdx = 0
        Do
            sp1p1 = poly1(segIdx)
            sp1p2 = poly1((segIdx + 1) Mod poly1.Count)
            cpIdx = 0
            cp = CP2(cpIdx)
            Do
                ' Uses a tighter tolerance (0.0001) than the default IsPointOfLine overload, so a
                ' crossing is not placed on a neighbouring edge that merely passes close by.
                If Geo.IsPointOfLine(sp1p1.X, sp1p1.Y, sp1p2.X, sp1p2.Y, cp.X, cp.Y, 0.0001) Then
                    Dim idx As Integer = (segIdx + 1) Mod poly1.Count
                    poly1.Insert(idx, cp)
                    CP2.Remove(cp)
                    ' An original vertex lying within 0.0001 of the inserted crossing is removed,
                    ' so the outline does not hold the same corner twice.
                    If Geo.Distance(cp, sp1p1) < 0.0001 Then
                        poly1.Remove(sp1p1)
                    End If
                    If Geo.Distance(cp, sp1p2) < 0.0001 Then
                        poly1.Remove(sp1p2)
                    End If
                    ' The insert shifted the indices of poly1. Setting -1 here, followed by the
                    ' increment below, restarts the scan at edge 0. Each pass places one crossing.
                    segIdx = -1
                    Exit Do
                End If
                cpIdx += 1
                If CP2.Count > cpIdx Then cp = CP2(cpIdx)
            Loop Until cpIdx > CP2.Count - 1 Or CP2.Count = 0
            ' The scan ends when all crossings are placed or no edge accepts the ones left.
            ' Crossings left over are not inserted into this polygon.
            segIdx += 1
        Loop Until segIdx > poly1.Count - 1 Or CP2.Count = 0

        ' CP2 was emptied by the poly1 pass, so it is refilled with the same instances for the
        ' poly2 pass.
        CP2.Clear()
        For i As Integer = 0 To cutPoints.Count - 1
            CP2.Add(cutPoints(i))
        Next i

        segIdx = 0
        Do
            sp1p1 = poly2(segIdx)
            sp1p2 = poly2((segIdx + 1) Mod poly2.Count)
            cpIdx = 0
            cp = CP2(cpIdx)
            Do
                If Geo.IsPointOfLine(sp1p1.X, sp1p1.Y, sp1p2.X, sp1p2.Y, cp.X, cp.Y, 0.0001) Then
                    Dim idx As Integer = (segIdx + 1) Mod poly2.Count
                    poly2.Insert(idx, cp)
                    CP2.Remove(cp)
                    If Geo.Distance(cp, sp1p1) < 0.0001 Then
                        poly2.Remove(sp1p1)
                    End If

                    If Geo.Distance(cp, sp1p2) < 0.0001 Then
                        poly2.Remove(sp1p2)
                    End If
                    segIdx = -1
                    Exit Do
                End If
                cpIdx += 1
                If CP2.Count > cpIdx Then cp = CP2(cpIdx)
            Loop Until cpIdx > CP2.Count - 1 Or CP2.Count = 0
            segIdx += 1
        Loop Until segIdx > poly2.Count - 1 Or CP2.Count = 0

        ' Orders the crossings themselves by winding. If they run the same way as poly1 they are
        ' reversed, so the pruning and tracing below walk them against poly1.
        Dim xArea As Double = Geo.GetPolygonArea(cutPoints)

        If (System.Math.Sign(xArea) <> 0) AndAlso (System.Math.Sign(xArea) = System.Math.Sign(area1)) Then
            Geo.PointListReversing(cutPoints)
        End If

        Dim i2, endIdx1, endIdx2 As Integer
        Dim cb1, cb2, tp, ep As PointD

        ' Prunes crossings. For each crossing cb2 with neighbours cb1 and tp, cb2 is dropped when
        ' all poly1 vertices from cb1 to tp lie inside poly2 and all poly2 vertices from tp to cb1
        ' lie inside poly1.
        i2 = 0

        Do

            ' Adding Count - 1 before Mod makes the previous index wrap from 0 to the last
            ' crossing instead of going to -1.
            cb1 = cutPoints((i2 + cutPoints.Count - 1) _
                            Mod cutPoints.Count)
            cb2 = cutPoints(i2)
            tp = cutPoints((i2 + 1) Mod cutPoints.Count)

            ' With one or two crossings left, the previous and next crossing are the same object
            ' and there is nothing more to prune.
            If cb1 Is tp Then Exit Do

            'cb1 is the previous cutting point.
            'cb2 is the current cutting point.
            'tp  is the following cutting point.

            Dim j1 As Integer = poly1.IndexOf(cb1)
            ' j1 and j2 locate cb1 and tp in poly1. j12 and j22 locate tp and cb1 in poly2, so the
            ' poly2 range runs the other way round, from tp back to cb1.
            Dim j12 As Integer = poly2.IndexOf(tp)
            Dim j2 As Integer = poly1.IndexOf(tp)
            Dim j22 As Integer = poly2.IndexOf(cb1)

            ' Unwraps indices so that the ranges below always walk forward. With poly1.Count = 8,
            ' j1 = 6 and j2 = 1 become j1 = 6 and j2 = 9, which visits indices 7 and 0.
            If j2 < j1 Then j2 += poly1.Count
            If j22 < j12 Then j22 += poly2.Count
            ' cb1 and tp sit next to each other in poly1, so there are no vertices between them to
            ' test and cb2 is kept.
            If System.Math.Abs(j1 - j2) = 1 Then
                i2 += 1
            Else
                For j As Integer = j1 + 1 To j2 - 1
                    ep = poly1(j Mod poly1.Count)
                    If Geo.PunktInnerhalbPolygon(poly2, ep) = False Then
                        i2 += 1
                        ' Continue Do jumps to the Loop While test, so i2 has already moved on and
                        ' cb2 stays.
                        Continue Do
                    End If
                Next j
                If System.Math.Abs(j12 - j22) = 1 Then
                    i2 += 1
                Else
                    For j As Integer = j12 + 1 To j22 - 1
                        ep = poly2(j Mod poly2.Count)
                        If Geo.PunktInnerhalbPolygon(poly1, ep) = False Then
                            i2 += 1
                            Continue Do
                        End If
                    Next j
                    ' i2 is not advanced after the removal, because the crossing that slid into
                    ' slot i2 still needs checking.
                    cutPoints.Remove(cb2)
                End If
            End If
        Loop While i2 < cutPoints.Count

        ' Traces the result. It starts at the first crossing, repeatedly finds the next crossing
        ' along poly1, and appends the vertices between the two crossings from whichever polygon
        ' belongs to the result.
        poly = New List(Of PointD)
        Dim startPoint As PointD = cutPoints(0)
        Dim k As Integer

        Do
            poly.Add(startPoint)
            ' i1 and j1 are the positions of the current crossing in poly1 and poly2. The For loop
            ' looks for the next poly1 vertex that is itself a crossing. endIdx1 and endIdx2 are
            ' unwrapped past Count in the same way as in the pruning loop.
            Dim i1 As Integer = poly1.IndexOf(startPoint)
            Dim j1 As Integer = poly2.IndexOf(startPoint)
            If cutPoints.Count > 1 Then
                For k = 1 To poly1.Count - 1
                    i2 = (i1 + k) Mod poly1.Count
                    Dim t As Integer = cutPoints.IndexOf(poly1(i2))
                    If t > -1 Then
                        startPoint = cutPoints(t)
                        endIdx1 = i2
                        endIdx2 = poly2.IndexOf(startPoint)
                        If endIdx1 < i1 Then endIdx1 += poly1.Count
                        If endIdx2 < j1 Then endIdx2 += poly2.Count
                        Exit For
                    End If
                Next k
            Else
                ' With a single crossing, both runs go once around the whole polygon back to the
                ' crossing.
                endIdx1 = i1 + poly1.Count
                endIdx2 = j1 + poly2.Count
            End If
            ' Union: take poly1's run when its first vertex after the crossing lies outside poly2,
            ' otherwise poly2's run when its first vertex lies outside poly1.
            If add Then
                If cutPoints.Count > 1 Then
                    If (endIdx1 - i1 > 1) AndAlso Not Geo.PunktInnerhalbPolygon(poly2, poly1((i1 + 1) Mod poly1.Count)) Then
                        For k = i1 + 1 To endIdx1 - 1
                            poly.Add(poly1(k Mod poly1.Count))
                        Next k
                    ElseIf (endIdx2 - j1 > 1) AndAlso Not Geo.PunktInnerhalbPolygon(poly1, poly2((j1 + 1) Mod poly2.Count)) Then
                        For k = j1 + 1 To endIdx2 - 1
                            poly.Add(poly2(k Mod poly2.Count))
                        Next k
                    End If
                Else
                    ' With one crossing, the union is poly1's full outline followed by poly2's
                    ' full outline.
                    For k = i1 + 1 To endIdx1 - 1
                        poly.Add(poly1(k Mod poly1.Count))
                    Next k
                    For k = j1 + 1 To endIdx2 - 1
                        poly.Add(poly2(k Mod poly2.Count))
                    Next k
                End If
            Else
                ' Difference: take poly1's run when it leaves poly2, otherwise poly2's run when it
                ' lies inside poly1. The reversed winding set above makes that run bound the
                ' cut-out part.
                If (endIdx1 - i1 > 1) AndAlso Not Geo.PunktInnerhalbPolygon(poly2, poly1((i1 + 1) Mod poly1.Count)) Then
                    For k = i1 + 1 To endIdx1 - 1
                        poly.Add(poly1(k Mod poly1.Count))
                    Next k
                ElseIf (endIdx2 - j1 > 1) AndAlso Geo.PunktInnerhalbPolygon(poly1, poly2((j1 + 1) Mod poly2.Count)) Then
                    For k = j1 + 1 To endIdx2 - 1
                        poly.Add(poly2(k Mod poly2.Count))
                    Next k
                End If
            End If
        Loop While startPoint IsNot cutPoints(0)

        ' Joining runs can put a crossing next to an equal vertex, so near duplicates within 0.001
        ' are removed before returning.
        Geo.PolygonClearIdenticalPoints(poly)
        Return poly
    End Function

    ''' <summary>
    ''' Calculates a tangent to a point with the given circle and the tangential 
    ''' points of the circle.
    ''' </summary>
    ''' <param name="p0">Point to which you want to draw a tangent.</param>
    ''' <param name="m">Center point of the circle.</param>
    ''' <param name="r">Radius of the circle.</param>
    ''' <param name="b1">Calculated tangency point 1.</param>
    ''' <param name="b2">calculated tangency point 2.</param>
    ''' <returns>False if the point is in the circle or on the edge. Otherwise true and the
    ''' tangency is valid on the other parameter points.</returns>
    ''' <remarks></remarks>
    Public Shared Function TangentToCircle(ByVal p0 As PointD, ByVal m As PointD, ByVal r As Double, ByRef b1 As PointD, ByRef b2 As PointD) As Boolean
        ' Both outputs start as Nothing and stay Nothing on every False return. Example: p0 =
        ' (5,0), m = (0,0) and r = 3 give (1.8, 2.4) and (1.8, -2.4), each 4 from p0.
        b1 = Nothing : b2 = Nothing

        ' A point on the circle or inside it has no tangent through two distinct points.
        If Geo.Distance(p0, m) <= r Then Return False

        Dim a = p0.X
        Dim c = p0.Y
        Dim b = m.X
        Dim d = m.Y
        Dim e = r ^ 2  'Radius needed squared.

        ' k and h are the offset from the centre to p0. Both tangency points satisfy k(x-b) +
        ' h(y-d) = r², the line through the two touch points.
        Dim k = a - b
        Dim h = c - d

        ' The line is solved for y only when h is not near zero. Otherwise the slope g = -k/h
        ' would blow up, so the vertical-line branch below is used instead.
        If System.Math.Abs(h) > 0.0001 Then
            'The tangency points lie on the line y = g * x + p.
            Dim g = -k / h
            Dim p = 1 / h * (k * b + h * d + e)

            ' Substituting y = g x + p into (x-b)² + (y-d)² = r² gives x² + q x + t = 0. Its roots
            ' are -q/2 ± sqrt((q/2)² - t).
            Dim q = 2 * (g * p - g * d - b) / (1 + g ^ 2)
            Dim t = (b ^ 2 + (p - d) ^ 2 - e) / (1 + g ^ 2)
            Dim discriminant = (q / 2) ^ 2 - t

            If System.Math.Round(discriminant, 8) < 0 Then Return False

            b1 = New PointD : b2 = New PointD
            ' b1 takes the larger root in x and b2 the smaller, and each y follows from the line.
            b1.X = -(q / 2) + System.Math.Sqrt(discriminant)
            b1.Y = g * b1.X + p

            b2.X = -(q / 2) - System.Math.Sqrt(discriminant)
            b2.Y = g * b2.X + p
        Else
            ' Guards the division by k below. With h near zero, k = 0 would mean p0 sits on the
            ' centre.
            If (k = 0) Then Return False

            'The tangency points lie on the vertical line x = p.
            Dim g = -2 * d
            ' Vertical touch line x = b + r²/k. For p0 = (5,0), m = (0,0) and r = 3 this gives x =
            ' 1.8.
            Dim p = e / k + b
            Dim t = p ^ 2 - 2 * p * b + b ^ 2 + d ^ 2 - e
            ' From (y-d)² = r² - (p-b)² written as y² + g y + t = 0. In the example t = -5.76 and
            ' the discriminant is 5.76, so y = ±2.4.
            Dim discriminant = (g / 2) ^ 2 - t

            If System.Math.Round(discriminant, 8) < 0 Then Return False

            b1 = New PointD : b2 = New PointD

            b1.X = p
            b1.Y = -(g / 2) + System.Math.Sqrt(discriminant)
            b2.X = p
            b2.Y = -(g / 2) - System.Math.Sqrt(discriminant)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Calculates a tangent to a point with the given circle and the tangential 
    ''' points of the circle.
    ''' </summary>
    ''' <param name="p0">Point to which you want to draw a tangent.</param>
    ''' <param name="m">Center point of the circle.</param>
    ''' <param name="r">Radius of the circle.</param>
    ''' <param name="protrusion">Protrusions around the point on the line in relation to
    ''' the DistanceUnit.</param>
    ''' <param name="b1">Calculated tangency point 1.</param>
    ''' <param name="b2">calculated tangency point 2.</param>
    ''' <returns>False if the point is in the circle or on the edge. Otherwise true and the
    ''' tangency is valid on the other parameter points.</returns>
    ''' <remarks></remarks>
    Public Shared Function TangentToCircle(ByVal p0 As PointD, ByVal m As PointD,
                                           ByVal r As Double, ByVal protrusion As Double,
                                           ByRef b1 As PointD, ByRef b2 As PointD) As Boolean
        Dim sx As Double

        If TangentToCircle(p0, m, r, b1, b2) Then
            ' Both tangent segments from p0 have the same length, so one distance serves for b1
            ' and b2. A negative protrusion shortens them, and a total of zero or less gives False
            ' with both outputs Nothing.
            sx = Geo.Distance(p0, b1) + protrusion
            If sx <= 0 Then
                b1 = Nothing : b2 = Nothing : Return False
            End If

            ' Moves each touch point along its own tangent to distance sx from p0. With tangent
            ' length 4 and protrusion 1, both end 5 from p0.
            b1 = GetPointOnLineWithDistance(p0, b1, sx)
            b2 = GetPointOnLineWithDistance(p0, b2, sx)

            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Calculates a tangent to a point and a given rectangle and returns the 
    ''' tangential points of the rectangle.
    ''' </summary>
    ''' <param name="p0">Point to which you want to draw a tangent.</param>
    ''' <param name="x">X-Coordinate of the rectangle.</param>
    ''' <param name="y">Y-Coordinate of the rectangle.</param>
    ''' <param name="width">Width of the rectangle.</param>
    ''' <param name="height">Height of the rectangle.</param>
    ''' <param name="b1">Calculated tangency point 1.</param>
    ''' <param name="b2">calculated tangency point 2.</param>
    ''' <returns>False if the point is in the rectangle or on the edge. Otherwise true and the
    ''' tangency is valid on the other parameter points.</returns>
    ''' <remarks></remarks>
    Public Shared Function TangentToRectangle(ByVal p0 As PointD, ByVal x As Double, ByVal y As Double,
                                              ByVal width As Double, ByVal height As Double,
                                              ByRef b1 As PointD, ByRef b2 As PointD) As Boolean

        b1 = Nothing : b2 = Nothing

        Dim points(3) As PointD
        points(0) = New PointD(x, y)
        points(1) = New PointD(x + width, y)
        points(2) = New PointD(points(1).X, y + height)
        points(3) = New PointD(x, points(2).Y)
        Dim dMax As Double = 0

        ' Points on the edge count as inside and return False, with both outputs Nothing.
        If p0.X >= x And p0.X - x <= width And
            p0.Y >= y And p0.Y - y <= height Then Return False

        ' Tries all six corner pairs and keeps the pair that spans the widest angle seen from p0.
        ' On ties the first pair wins. p0 = (-5,1) with rectangle (0,0,4,2) gives (0,0) and (0,2)
        ' at about 22.6 degrees.
        For i As Integer = 0 To 3
            For j As Integer = i + 1 To 3
                Dim d As Double = AngleBetweenThreePoints_DEG(p0, points(i), points(j))

                If d > dMax Then
                    dMax = d
                    b1 = points(i)
                    b2 = points(j)
                End If
            Next j
        Next i

        Return True
    End Function

    ''' <summary>
    ''' Calculates a tangent to a point and a given rectangle and returns the 
    ''' tangential points of the rectangle.
    ''' </summary>
    ''' <param name="p0">Point to which you want to draw a tangent.</param>
    ''' <param name="x">X-Coordinate of the rectangle.</param>
    ''' <param name="y">Y-Coordinate of the rectangle.</param>
    ''' <param name="width">Width of the rectangle.</param>
    ''' <param name="height">Height of the rectangle.</param>
    ''' <param name="protrusion">Protrusions around the point on the line in relation to
    ''' the DistanceUnit.</param>
    ''' <param name="b1">Calculated tangency point 1.</param>
    ''' <param name="b2">calculated tangency point 2.</param>
    ''' <returns>False if the point is in the rectangle or on the edge. Otherwise true and the
    ''' tangency is valid on the other parameter points.</returns>
    ''' <remarks></remarks>
    Public Shared Function TangentToRectangle(ByVal p0 As PointD, ByVal x As Double, ByVal y As Double,
                                              ByVal width As Double, ByVal height As Double, ByVal protrusion As Double,
                                              ByRef b1 As PointD, ByRef b2 As PointD) As Boolean
        Dim sx As Double

        If TangentToRectangle(p0, x, y, width, height, b1, b2) Then
            ' Uses the longer of the two corner distances so that both extended points end at the
            ' same distance from p0. Corners 5.10 away with protrusion 1 end 6.10 from p0.
            sx = System.Math.Max(Geo.Distance(p0, b1), Geo.Distance(p0, b2)) + protrusion
            If sx <= 0 Then
                b1 = Nothing : b2 = Nothing : Return False
            End If

            b1 = GetPointOnLineWithDistance(p0, b1, sx)
            b2 = GetPointOnLineWithDistance(p0, b2, sx)

            Return True
        End If

        Return False
    End Function

End Class
