' Holds a polygon as a list of PointF vertices and computes its signed area, centroid coordinates,
' point containment and segment crossings, alongside small geometry helpers for circles, lines and
' unit vectors. The area loop only pairs consecutive list entries, so the ring closes only when
' the last point repeats the first; the list constructor appends that closing point itself. Area()
' stores the value that Sy() and Sx() divide by, so Area() must run first on the current points.
' TestIntersectLines writes its hit into the shared intersection fields read back through
' IntersectPoint and sets PolygonKomplex.
Imports System.Drawing
Friend Class cPolygon
    Implements IDisposable
    Private Const DBL_Constant As Double = 0.000000000001

    Public PointList As New List(Of PointF)
    Private _Area As Double = 0.0
    Private _Intersect_X As Single = 0
    Private _Intersect_Y As Single = 0
    Private _IntersectPoint As PointF = PointF.Empty
    Private _Polygon_Komplex As Boolean
    Private _AreaNegativ As Boolean
    Private _AreaPositiv As Boolean

    ''' <summary>
    ''' Copies the two coordinate fields into the stored PointF on every read, so it reports
    ''' whatever TestIntersectLines or the Intersect_X/Intersect_Y setters last wrote.
    ''' </summary>
    Public ReadOnly Property IntersectPoint As PointF
        Get
            _IntersectPoint.X = _Intersect_X
            _IntersectPoint.Y = _Intersect_Y
            Return _IntersectPoint
        End Get
    End Property
    Public ReadOnly Property IsAreaNegativ() As Boolean
        Get
            Return _AreaNegativ
        End Get
    End Property
    Public Property PolygonKomplex() As Boolean
        Get
            Return _Polygon_Komplex
        End Get
        Set(ByVal Value As Boolean)
            _Polygon_Komplex = Value
        End Set
    End Property
    Public Property Intersect_Y() As Single
        Get
            Return _Intersect_Y
        End Get
        Set(ByVal Value As Single)
            _Intersect_Y = Value
        End Set
    End Property

    Public Property Intersect_X() As Single
        Get
            Return _Intersect_X
        End Get
        Set(ByVal Value As Single)
            _Intersect_X = Value
        End Set
    End Property

    ''' <summary>
    ''' An index outside 0 to Count - 1 throws from the underlying List.
    ''' </summary>
    Default Public ReadOnly Property Konturpunkt(index As Integer) As PointF
        Get
            Return PointList(index)
        End Get
    End Property

    Public Sub Clear()
        PointList.Clear()
    End Sub

    Public ReadOnly Property isAreaPositiv() As Boolean
        Get
            Return _AreaPositiv
        End Get
    End Property

    Public Sub AddItem(ByVal x As Double, ByVal y As Double)

        ' Coordinates keep their fractions, narrowed to Single precision for PointF.
        PointList.Add(New PointF(CSng(x), CSng(y)))

    End Sub

    Public Sub AddItem(ByVal p As PointF)

        PointList.Add(p)

    End Sub
    ''' <summary>
    ''' Point widens implicitly to PointF, so integer vertices are stored with no loss.
    ''' </summary>
    Public Sub AddItem(ByVal p As Point)

        PointList.Add(p)

    End Sub

    ''' <summary>
    ''' Shoelace sum over consecutive pairs only; for the square (0,0),(1,0),(1,1),(0,1),(0,0) the
    ''' terms are 0, 1, 1 and 0, giving 2 / 2 = 1, a positive area. Reversing the vertex order flips
    ''' the sign.
    ''' </summary>
    Public Function Area() As Double
        ' TrimExcess only shrinks spare capacity; it does not change the points or the result.
        PointList.TrimExcess()

        Dim Trapezsumme As Double = 0
        Dim Teilsumme As Double = 0

        For i As Integer = 0 To PointList.Count - 2
            Teilsumme = (PointList(i).X * PointList(i + 1).Y) - (PointList(i + 1).X * PointList(i).Y)
            Trapezsumme += Teilsumme
        Next

        _Area = Trapezsumme / 2.0
        ' Both flags follow the sign of the latest area; a zero area sets neither.
        _AreaNegativ = (_Area < 0.0)
        _AreaPositiv = (_Area > 0.0)

        Area = _Area
    End Function

    ''' <summary>
    '''  Statisches Moment in Y-Richtung berechnen
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Sy() As Double

        Dim Trapezsumme As Double = 0
        Dim Teilsumme As Double = 0

        For i As Integer = 0 To PointList.Count - 2


            Teilsumme = (PointList(i).X * PointList(i + 1).Y) - (PointList(i + 1).X * PointList(i).Y)
            Trapezsumme += Teilsumme * (PointList(i).Y + PointList(i + 1).Y)
        Next

        Sy = Trapezsumme / 6.0 / _Area

    End Function


    ''' <summary>
    '''  Statisches Moment in X-Richtung berechnen
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Sx() As Double

        Dim Trapezsumme As Double = 0
        Dim Teilsumme As Double = 0

        For i As Integer = 0 To PointList.Count - 2

            Teilsumme = (PointList(i).X * PointList(i + 1).Y) - (PointList(i + 1).X * PointList(i).Y)
            Trapezsumme += Teilsumme * (PointList(i).X + PointList(i + 1).X)
        Next

        Sx = Trapezsumme / 6.0 / _Area

    End Function

    Public Sub New()

        Clear()

    End Sub
    ''' <summary>
    ''' The parameter shadows the PointList field, so the loop reads the argument and AddItem writes
    ''' the field in reverse order. The appended last argument element equals the first stored
    ''' point, closing the ring; for input A,B,C the stored list is C,B,A,C.
    ''' </summary>
    Public Sub New(ByVal PointList As List(Of PointF))

        Clear()

        For i = PointList.Count - 1 To 0 Step -1
            AddItem(PointList(i))
        Next

        If PointList.Count > 0 Then AddItem(PointList(PointList.Count - 1))

        ' Unlike Area(), a zero area here sets IsAreaNegativ to True.
        If Me.Area() > 0.0 Then
            _AreaPositiv = True : _AreaNegativ = False
        Else
            _AreaPositiv = False : _AreaNegativ = True
        End If

    End Sub

    ''' <summary>
    ''' Testet ob Punkt innerhalb des Polygon liegt.
    ''' </summary>
    ''' <param name="Testpunkt"></param>
    ''' <returns></returns>
    Public ReadOnly Property PunktInnerhalbPolygon(ByVal Testpunkt As PointF) As Boolean
        Get
            Return (IsPointInsidePolygon(Testpunkt.X, Testpunkt.Y))
        End Get
    End Property
    ''' <summary>
    ''' Testet ob Punkt innerhalb des Polygon liegt.
    ''' </summary>
    ''' <param name="X"></param>
    ''' <param name="Y"></param>
    ''' <returns></returns>
    Public ReadOnly Property IsPointInsidePolygon(ByVal X As Double, ByVal Y As Double) As Boolean
        Get
            Try
                'Bogenmaß des Polygons bilden. Addiere die Winkel aller Punkte
                Dim TotalAngle As Double = GetAngle(PointList(PointList.Count - 1).X, PointList(PointList.Count - 1).Y, X, Y, PointList(0).X, PointList(0).Y)

                For i As Integer = 0 To PointList.Count - 2
                    TotalAngle += GetAngle(PointList(i).X, PointList(i).Y, X, Y, PointList(i + 1).X, PointList(i + 1).Y)
                Next

                IsPointInsidePolygon = System.Math.Abs(TotalAngle) > DBL_Constant
            Catch exc As Exception

            End Try
        End Get
    End Property
    ''' <summary>
    ''' Signed angle at B from A to C: atan2 of the cross term and the dot product of A-B and C-B,
    ''' in the range -π to π.
    ''' </summary>
    Private Shared Function GetAngle(Ax As Double, Ay As Double, Bx As Double, By As Double, Cx As Double, Cy As Double) As Double
        Dim Sprod As Double = Skalarprodukt(Ax, Ay, Bx, By, Cx, Cy)
        GetAngle = System.Math.Atan2(KreuzProduktLaenge(Ax, Ay, Bx, By, Cx, Cy), Sprod)
    End Function
    Private Shared Function AngleBetween_2_Points(Start As Point, Ziel As Point) As Single
        Ziel.X -= Start.X
        Ziel.Y -= Start.Y
        Return CSng(System.Math.Atan2(Ziel.Y, Ziel.X) / 0.017453292519943295)
    End Function
    Private Shared Function Skalarprodukt(Ax As Double, Ay As Double, Bx As Double, By As Double, Cx As Double, Cy As Double) As Double
        Dim Uv As Double = 0
        Dim Wv As Double = 0
        Dim Vv As Double = 0
        Dim Vw As Double = 0
        Uv = Ax - Bx
        Wv = Ay - By
        Vv = Cx - Bx
        Vw = Cy - By
        Skalarprodukt = Uv * Vv + Wv * Vw
    End Function

    ''' <summary>
    ''' Z component of the cross product of A-B and C-B; its sign gives the turn direction at B.
    ''' </summary>
    Private Shared Function KreuzProduktLaenge(Ax As Double, Ay As Double, Bx As Double, By As Double, Cx As Double, Cy As Double) As Double
        KreuzProduktLaenge = (Ax - Bx) * (Cy - By) - (Ay - By) * (Cx - Bx)
    End Function
    Private Function atan2d(dx As Double, dy As Double) As Double
        Return System.Math.Atan2(dx, dy / System.Math.Atan(1))
    End Function

    'IDisposable
    Private disposedValue As Boolean = False        ' So chest von überflüssigen Aufrufen...

    ''' <summary>
    ''' Empties the points and resets the cached area only on the first call, so later calls do
    ''' nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            PointList.Clear()
            PointList.TrimExcess()
            _Area = 0.0
        End If
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' Parametric segment test: NumerA is the position along P2-P3 and NumerB along P0-P1, and both
    ''' must lie in [0,1], endpoints included. For P0=(0,0), P1=(2,2), P2=(0,2), P3=(2,0), denom is
    ''' 8, both values are 0.5 and the hit is (1,1). Parallel or zero-length segments give denom 0
    ''' and return False.
    ''' </summary>
    Public Function TestIntersectLines(ByVal P0 As Point, ByVal P1 As Point, ByVal P2 As Point, ByVal P3 As Point) As Boolean
        Dim s10_x, s10_y, s32_x, s32_y, denom As Single
        s10_x = P1.X - P0.X
        s10_y = P1.Y - P0.Y

        s32_x = P3.X - P2.X
        s32_y = P3.Y - P2.Y

        denom = (s32_x * s10_y) - (s32_y * s10_x)
        If denom = 0 Then Return 0 ' Fehler! Überhaupt keine Kollision. Also keine Testpunkte
        Dim NumerA As Single = (s10_x * (P2.Y - P0.Y) + s10_y * (P0.X - P2.X)) / denom
        ' This denominator is denom negated, which keeps NumerB's sign correct.
        Dim NumerB As Single = (s32_x * (P0.Y - P2.Y) + s32_y * (P2.X - P0.X)) / ((s32_y * s10_x) - (s32_x * s10_y))
        Dim Inters1 As Boolean = (NumerA >= 0.0) And (NumerA <= 1.0)
        Dim Inters2 As Boolean = (NumerB >= 0.0) And (NumerB <= 1.0)

        TestIntersectLines = Inters1 And Inters2
        If TestIntersectLines = True Then

            _Intersect_X = P0.X + NumerB * s10_x
            _Intersect_Y = P0.Y + NumerB * s10_y

            ' Only set on a hit; nothing here sets it back to False.
            PolygonKomplex = True


        End If
    End Function
    ' Dieser Code wird von Visual Basic hinzugefügt, um das Dispose-Muster richtig zu implementieren.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ändern Sie diesen Code nicht. Fügen Sie oben in Dispose(disposing As Boolean) Bereinigungscode ein.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
<Serializable()> _
Friend Class cItem

    Private _Punkt As PointF = PointF.Empty
    Private _IsInPolygon As Boolean = False
    Public Property Punkt As PointF
        Get
            Return _Punkt
        End Get
        Set(value As PointF)
            _Punkt = value
        End Set
    End Property

    Public Property IsInPoly As Boolean
        Get
            Return _IsInPolygon
        End Get
        Set(value As Boolean)
            _IsInPolygon = value
        End Set
    End Property


End Class
''' <summary>
''' Holds a point with an associated distance, for ordering points by that value.
''' </summary>
Friend Class c_sortItem


    Private _Dist As Single = 0
    Private _Punkt As PointF = PointF.Empty

    Public Property Dist As Single
        Get
            Return _Dist
        End Get
        Set(value As Single)
            _Dist = value
        End Set
    End Property

    Public Property Punkt As PointF
        Get
            Return _Punkt
        End Get
        Set(value As PointF)
            _Punkt = value
        End Set
    End Property

End Class
Friend Class PolygonHelper
    Public Shared Function DistanzOf2PointsF(p1 As PointF, p2 As PointF) As PointF
        Return New PointF(p2.X - p1.X, p2.Y - p1.Y)
    End Function
    Public Shared Function DistanzOf2Points(p1 As Point, p2 As Point) As Point
        Return New Point(p2.X - p1.X, p2.Y - p1.Y)
    End Function

    ''' <summary>
    ''' Z component of the 2D cross product p1 × p2.
    ''' </summary>
    Public Shared Function Kreuzung(p1 As PointF, p2 As PointF) As Double
        Return CDbl(p1.X * p2.Y - p2.X * p1.Y)
    End Function

    ''' <summary>
    ''' Cross product of (pk - pi) and (pj - pi); its sign tells on which side of the line pi-pj the
    ''' point pk lies, and zero means collinear.
    ''' </summary>
    Public Shared Function Direction(ByVal pi As PointF, ByVal pj As PointF, ByVal pk As PointF) As Double
        Return Kreuzung(DistanzOf2PointsF(pi, pk), DistanzOf2PointsF(pi, pj))
    End Function

    '''<summary> 
    ''' Check if two line segments intersect.
    ''' </summary>
    ''' <param name="l1p1"></param>
    ''' <param name="l1p2"></param>
    ''' <param name="l2p1"></param>
    ''' <param name="l2p2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Schneiden(l1p1 As PointF, l1p2 As PointF, l2p1 As PointF, l2p2 As PointF) As Boolean

        Dim d1 As Double = Direction(l2p1, l2p2, l1p1)
        Dim d2 As Double = Direction(l2p1, l2p2, l1p2)

        Dim d3 As Double = Direction(l1p1, l1p2, l2p1)
        Dim d4 As Double = Direction(l1p1, l1p2, l2p2)

        If (((d1 > 0 And d2 < 0) Or (d1 < 0 And d2 > 0)) And ((d3 > 0 And d4 < 0) Or (d3 < 0 And d4 > 0))) Then
            Return 1
        Else
            Return 0
        End If
    End Function

End Class

Friend Class Circle
    Public Center As Vector2D
    Public Radius As Double

    Public Sub New(center As Vector2D, radius As Double)
        Me.Center = center
        Me.Radius = radius
    End Sub

    ''' <summary>
    ''' Signed distance to the rim: negative inside the circle, zero on it, positive outside.
    ''' </summary>
    Public Function Distance(point As Vector2D) As Double
        Return (point - Center).Abs() - Radius
    End Function

    Public Function IsPointOnObject(point As Vector2D) As Boolean
        Return (point - Center).Abs() <= Radius
    End Function

    Public Sub Translate(delta As Vector2D)
        Center = Center + delta
    End Sub

    ''' <summary>
    ''' On the rim within an absolute tolerance of 1e-9, unlike IsPointOnObject, which also accepts
    ''' interior points.
    ''' </summary>
    Public Function IsPointOnLine(point As Vector2D) As Boolean
        Return System.Math.Abs((point - Center).Abs() - Radius) < 0.000000001
    End Function

End Class
Friend Class StraightLine
    Public Anchor As Vector2D
    Public Direction As Vector2D

    Public Sub New(anchor As Vector2D, direction As Vector2D)
        Me.Anchor = anchor
        Me.Direction = direction
    End Sub

    Public Shared Function CreateFromPoints(point1 As Vector2D, point2 As Vector2D) As StraightLine
        ' The direction is the full offset point2 - point1, so lambda 0 gives point1 and lambda 1
        ' gives point2 in VPoint.
        Return New StraightLine(point1, point2 - point1)
    End Function

    Public Function VPoint(lambda As Double) As Vector2D
        Return Anchor + lambda * Direction
    End Function

    ''' <summary>
    ''' Solves for lambda from the X component unless Direction.X is zero, then from Y; the point is
    ''' assumed to lie on the line, since only one component is checked.
    ''' </summary>
    Public Function LambdaFromPoint(point As Vector2D) As Double
        If Direction.X <> 0 Then
            Return (point.X - Anchor.X) / Direction.X
        Else
            Return (point.Y - Anchor.Y) / Direction.Y
        End If
    End Function

    Public Function Distance(point As Vector2D) As Double
        Return System.Math.Abs(Direction.Normal() * (point - Anchor))
    End Function

    Public Sub Translate(delta As Vector2D)
        Anchor = Anchor + delta
    End Sub

End Class
<Serializable()> _
    Public Class UnitVector2D
        Inherits Vector2D

        ''' <summary>
        ''' Divides both components by the length; a zero-length vector gives a zero divisor.
        ''' </summary>
        Public Sub New(v As Vector2D)
            Dim len As Double = v.Abs()
            X = v.X / len
            Y = v.Y / len
        End Sub

        ''' <summary>
        ''' For (3,4) the length is 5, giving (0.6, 0.8); (0,0) divides 0 by 0 and yields NaN
        ''' components.
        ''' </summary>
        Public Sub New(x As Double, y As Double)
            Dim len As Double = System.Math.Sqrt(x * x + y * y)
            Me.X = x / len
            Me.Y = y / len
        End Sub

    End Class
