Namespace Zoom

    ''' <summary>
    ''' A 3D affine transformation built up step by step. Each step (Move, RotX/Y/Z, Mirror) is applied
    ''' to a point before the steps already added, as GDI+'s Matrix does in its default order, so
    ''' Move(b), RotZ(a), Mirror(..), RotZ(-a), Move(-b) mirrors about an axis through b at angle a.
    ''' Angles are in degrees.
    ''' </summary>
    Public Class Transformation

        Private m(3, 3) As Double

        Public Sub New()
            For i As Integer = 0 To 3
                m(i, i) = 1
            Next
        End Sub

        Private Sub Append(ByVal t As Double(,))
            Dim r(3, 3) As Double
            For i As Integer = 0 To 3
                For j As Integer = 0 To 3
                    For k As Integer = 0 To 3
                        r(i, j) += m(i, k) * t(k, j)
                    Next
                Next
            Next
            m = r
        End Sub

        Public Sub Move(ByVal dx As Double, ByVal dy As Double, Optional ByVal dz As Double = 0)
            Append(New Double(,) {{1, 0, 0, dx}, {0, 1, 0, dy}, {0, 0, 1, dz}, {0, 0, 0, 1}})
        End Sub

        Public Sub RotX(ByVal angle As Double)
            Dim c As Double = System.Math.Cos(angle * System.Math.PI / 180), s As Double = System.Math.Sin(angle * System.Math.PI / 180)
            Append(New Double(,) {{1, 0, 0, 0}, {0, c, -s, 0}, {0, s, c, 0}, {0, 0, 0, 1}})
        End Sub

        Public Sub RotY(ByVal angle As Double)
            Dim c As Double = System.Math.Cos(angle * System.Math.PI / 180), s As Double = System.Math.Sin(angle * System.Math.PI / 180)
            Append(New Double(,) {{c, 0, s, 0}, {0, 1, 0, 0}, {-s, 0, c, 0}, {0, 0, 0, 1}})
        End Sub

        Public Sub RotZ(ByVal angle As Double)
            Dim c As Double = System.Math.Cos(angle * System.Math.PI / 180), s As Double = System.Math.Sin(angle * System.Math.PI / 180)
            Append(New Double(,) {{c, -s, 0, 0}, {s, c, 0, 0}, {0, 0, 1, 0}, {0, 0, 0, 1}})
        End Sub

        ''' <summary>Scales each axis by the given factor; -1 mirrors that axis.</summary>
        Public Sub Mirror(ByVal fx As Double, ByVal fy As Double, ByVal fz As Double)
            Append(New Double(,) {{fx, 0, 0, 0}, {0, fy, 0, 0}, {0, 0, fz, 0}, {0, 0, 0, 1}})
        End Sub

        ''' <summary>Transforms the point in place.</summary>
        Public Sub SetPoint(ByRef x As Double, ByRef y As Double, ByRef z As Double)
            Dim nx As Double = m(0, 0) * x + m(0, 1) * y + m(0, 2) * z + m(0, 3)
            Dim ny As Double = m(1, 0) * x + m(1, 1) * y + m(1, 2) * z + m(1, 3)
            Dim nz As Double = m(2, 0) * x + m(2, 1) * y + m(2, 2) * z + m(2, 3)
            x = nx : y = ny : z = nz
        End Sub

        ''' <summary>Transforms a 2D point (z = 0) into result.</summary>
        Public Sub SetPoint(ByVal p As Drawing.PointF, ByRef result As Drawing.PointF)
            Dim x As Double = p.X, y As Double = p.Y, z As Double = 0
            SetPoint(x, y, z)
            result = New Drawing.PointF(CSng(x), CSng(y))
        End Sub

    End Class

End Namespace
