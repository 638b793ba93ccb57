' Builds a reinforcing stirrup as a polygon outline, either closed with hooked ends or open on one
' side. It can optionally shade the outline with gradient quads for a 3D look. SetValues must be
' called first: it builds the points at the origin, then moves them to the insert point according
' to the current alignment. The alignment setters later shift the built shape by the difference
' between the old and new offsets. Draw picks points by position, so it depends on the point order
' that CreateOpenStirrup produces.
Imports SellaVia.ViewGraphic
Imports System.Drawing
Imports System.Drawing.Drawing2D

Public Class Stirrup
    Inherits vp_Polygon

    ''' <summary>
    ''' SetValues sets this field, and the Move override shifts it. The placement move in SetValues
    ''' and the alignment setters call the base Move, so they leave it unchanged.
    ''' </summary>
    Private _InsertPoint As vp_Point

    Private _HorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Left
    Private _VerticalAlignment As VerticalAlignment = VerticalAlignment.Top
    ''' <summary>
    ''' None selects the closed shape in SetValues. It also makes Draw skip the gradient fill.
    ''' </summary>
    Private _OpenOnSide As OpenOn = OpenOn.None
    Private _3DEffect As Boolean = True

    Public Enum OpenOn
        'Closed Stirrup
        None
        Left
        Right
        Top
        Bottom
    End Enum

    Public Property InsertPoint() As vp_Point
        Get
            Return _InsertPoint
        End Get
        Set(ByVal value As vp_Point)
            _InsertPoint = value
        End Set
    End Property
    'Property for alignment
    Public Property HorizontalAlignment() As HorizontalAlignment
        Get
            Return _HorizontalAlignment
        End Get
        Set(ByVal value As HorizontalAlignment)
            ' The shape moves by the old offset minus the new one. Left is 0, Center is half the
            ' Bounds width and Right is the full width. Example: with width 100, Left to Center
            ' gives dx = 0 - 50 = -50, and Center to Right gives 50 - 100 = -50.
            If _HorizontalAlignment <> value Then
                Dim dx As Double = 0
                Select Case _HorizontalAlignment
                    Case HorizontalAlignment.Center
                        dx = Bounds.Width / 2
                    Case HorizontalAlignment.Right
                        dx = Bounds.Width
                End Select
                _HorizontalAlignment = value
                Select Case _HorizontalAlignment
                    Case HorizontalAlignment.Center
                        dx = dx - Bounds.Width / 2
                    Case HorizontalAlignment.Right
                        dx = dx - Bounds.Width
                End Select
                MyBase.Move(dx, 0)
            End If
        End Set
    End Property
    'Property for alignment
    Public Property VerticalAlignment() As VerticalAlignment
        Get
            Return _VerticalAlignment
        End Get
        Set(ByVal value As VerticalAlignment)
            ' Same scheme vertically, using Bounds height: Top is 0, Center is half and Bottom is
            ' the full height. Top to Bottom therefore moves the shape by minus the height.
            If _VerticalAlignment <> value Then
                Dim dy As Double = 0
                Select Case _VerticalAlignment
                    Case VerticalAlignment.Center
                        dy = Bounds.Height / 2
                    Case VerticalAlignment.Bottom
                        dy = Bounds.Height
                End Select
                _VerticalAlignment = value
                Select Case _VerticalAlignment
                    Case VerticalAlignment.Center
                        dy = dy - Bounds.Height / 2
                    Case VerticalAlignment.Bottom
                        dy = dy - Bounds.Height
                End Select
                MyBase.Move(0, dy)
            End If
        End Set
    End Property
    Public Sub SetValues(ByVal insertPoint As vp_Point, ByVal ds As Double, ByVal width As Double, ByVal height As Double, ByVal openOnSide As OpenOn)
        _InsertPoint = insertPoint
        _OpenOnSide = openOnSide
        ' The shape is always built at the origin; the code after this moves it into place.
        If _OpenOnSide = OpenOn.None Then
            CreateCloseStirrup(ds, width, height)
        Else
            CreateOpenStirrup(ds, width, height, _OpenOnSide)
        End If
        ' The offset uses the width and height passed in, not Bounds, and this code never swaps
        ' them, even for Top or Bottom openings. Example: Center/Center alignment with insert
        ' point (100, 50), width 40 and height 20 moves the shape by (80, 40).
        Dim insertX As Double = _InsertPoint.X
        Dim insertY As Double = _InsertPoint.Y
        Select Case _HorizontalAlignment
            Case HorizontalAlignment.Center
                insertX -= width / 2
            Case HorizontalAlignment.Right
                insertX -= width
        End Select
        Select Case _VerticalAlignment
            Case VerticalAlignment.Center
                insertY -= height / 2
            Case VerticalAlignment.Bottom
                insertY -= height
        End Select
        ' The base Move is used so _InsertPoint keeps the value passed in rather than being
        ' shifted a second time.
        MyBase.Move(insertX, insertY)
    End Sub
    'Propert for 3D
    Public Property with3DEffect() As Boolean
        Get
            Return _3DEffect
        End Get
        Set(ByVal value As Boolean)
            _3DEffect = value
        End Set
    End Property
    'Variable for Size
    Private nRad As Integer = 5
    'Function which creates a closed stirrup found in stirrup generators
    Private Sub CreateCloseStirrup(ByVal ds As Double, ByVal width As Double, ByVal height As Double)
        ' rS and rR are the inner and outer bend radii, 2*ds and 3*ds, so the bar between them is
        ' ds thick. The 5*ds runs form the overlapping hook at the closing corner. Example: ds=8
        ' gives rS=16, rR=24 and a start point of (0, 64).
        Dim rS As Double = 2 * ds
        Dim rR As Double = 3 * ds

        Me.NewPoint(0, rR + 5 * ds)
        NewPointDelta(ds, 0)
        NewPointDelta(0, -5 * ds)
        CreateCurve(rS, 0, 90, nRad)

        NewPointDelta(width - 2 * rR, 0)
        CreateCurve(0, rS, 90, nRad)

        NewPointDelta(0, height - 2 * rR)
        CreateCurve(-rS, 0, 90, nRad)

        NewPointDelta(-width + 2 * rR, 0)
        CreateCurve(0, -rS, 90, nRad)

        NewPointDelta(0, -height + 2 * rR + 5 * ds)
        NewPointDelta(-ds, 0)
        NewPointDelta(0, height - 2 * rR - 5 * ds)
        CreateCurve(rR, 0, -90, nRad)

        NewPointDelta(width - 2 * rR, 0)
        CreateCurve(0, -rR, -90, nRad)

        NewPointDelta(0, -height + 2 * rR)
        CreateCurve(-rR, 0, -90, nRad)

        NewPointDelta(-width + 2 * rR, 0)
        CreateCurve(0, rR, -90, nRad)
    End Sub
    'Function which creates an opened stirrup found in stirrup generators
    Private Sub CreateOpenStirrup(ByVal ds As Double, ByVal width As Double, ByVal height As Double, ByVal openOnSide As OpenOn)
        ' Top and Bottom openings are built as the left-open shape with width and height swapped,
        ' then turned further down.
        If openOnSide = OpenOn.Top Or openOnSide = OpenOn.Bottom Then
            Dim dum As Double = width
            width = height
            height = dum
        End If
        Dim nRad As Integer = 5
        Dim rS As Double = 2 * ds
        Dim rR As Double = 3 * ds
        ' The path traces the outer edge with radius rR, steps ds across the open end, then comes
        ' back along the inner edge with radius rS.
        Me.NewPoint(0, 0)
        NewPointDelta(width - rR, 0)
        CreateCurve(0, rR, 90, nRad)

        NewPointDelta(0, height - 2 * rR)
        CreateCurve(-rR, 0, 90, nRad)

        NewPointDelta(-width + rR, 0)
        NewPointDelta(0, -ds)
        NewPointDelta(width - rR, 0)

        CreateCurve(0, -rS, -90, nRad)
        NewPointDelta(0, -height + 2 * rR)
        CreateCurve(-rS, 0, -90, nRad)

        NewPointDelta(-width + rR, 0)

        ' The shape is always built open on the left. Other sides come from Mirror or Drive about
        ' the origin, followed by a Move by width or height.
        Select Case openOnSide
            Case OpenOn.Right
                Me.Mirror(New vp_Point, 90)
                MyBase.Move(width, 0)
            Case OpenOn.Top
                Me.Drive(New vp_Point, -90)
                MyBase.Move(0, width)
            Case OpenOn.Bottom
                Me.Drive(New vp_Point, 90)
                MyBase.Move(height, 0)
        End Select
    End Sub

    Public Overloads Overrides Sub Move(ByVal dx As Double, ByVal dy As Double)
        MyBase.Move(dx, dy)
        ' Keeps the insert point in step with the polygon whenever the shape is moved through this
        ' override.
        _InsertPoint.X += dx
        _InsertPoint.Y += dy
    End Sub

    Private Sub DrawBrush(ByVal g As System.Drawing.Graphics, ByVal p1 As vp_Point, ByVal p2 As vp_Point, ByVal p3 As vp_Point, ByVal p4 As vp_Point, ByVal Color1 As System.Drawing.Color, ByVal Color2 As System.Drawing.Color)

        ' Maps the four model points to device coordinates and fills the quad. The gradient runs
        ' from the midpoint of p1-p2 halfway toward the midpoint of p3-p4, and TileFlipX mirrors
        ' it. The bar is therefore gray at both edges and light in the middle.
        Dim objPoints() As PointF = New PointF(3) {}
        Viewport.TransformPoint(p1)
        objPoints(0) = New PointF(CSng(p1.XDraw), CSng(p1.YDraw))

        Viewport.TransformPoint(p2)
        objPoints(1) = New PointF(CSng(p2.XDraw), CSng(p2.YDraw))

        Viewport.TransformPoint(p3)
        objPoints(2) = New PointF(CSng(p3.XDraw), CSng(p3.YDraw))

        Viewport.TransformPoint(p4)
        objPoints(3) = New PointF(CSng(p4.XDraw), CSng(p4.YDraw))

        Dim fm As PointF = MidPoint(objPoints(0), objPoints(1))
        Dim l As PointF = MidPoint(fm, MidPoint(objPoints(2), objPoints(3)))
        Using lgb As LinearGradientBrush = New LinearGradientBrush(fm, l, Color1, Color2)
            lgb.WrapMode = Drawing2D.WrapMode.TileFlipX
            g.FillPolygon(lgb, objPoints)
        End Using

    End Sub

    Private Sub DrawRoundBrush(ByVal g As System.Drawing.Graphics, ByVal b1 As Integer, ByVal e1 As Integer)
        ' Walks inward from both ends and fills one quad per bend segment. With b1=1 and e1=26 it
        ' fills points (1,2,25,26), then (2,3,24,25), and so on, five times in all.
        For i = 0 To nRad - 1
            DrawBrush(g, MyBase.Point(b1), MyBase.Point(b1 + 1), MyBase.Point(e1 - 1), MyBase.Point(e1), Color.Gray, Color.LightGray)
            b1 = b1 + 1
            e1 = e1 - 1
        Next
    End Sub

    Private Function MidPoint(ByVal p1 As PointF, ByVal p2 As PointF) As PointF
        Return New PointF((p1.X + p2.X) / 2, (p1.Y + p2.Y) / 2)
    End Function

    Public Overrides Sub Draw(ByRef objG As System.Drawing.Graphics)

        ' With nRad = 5, the quads below use points 0-1 with 26-27, then 6-7 with 20-21, then 12
        ' to 15. Each pairs outer-edge points with inner-edge points counted back from the end.
        If with3DEffect Then
            ' Closed stirrups get no gradient fill here; only the base drawing happens.
            If _OpenOnSide = OpenOn.None Then

            Else
                'draw left bar
                DrawBrush(objG, MyBase.Point(0), MyBase.Point(1), MyBase.Point(4 * nRad + 6), MyBase.Point(4 * nRad + 7), Color.Gray, Color.LightGray)

                'Draw Left Top and left bottom part
                DrawRoundBrush(objG, 1, 4 * nRad + 6)

                'draw top bar	
                DrawBrush(objG, MyBase.Point(nRad + 1), MyBase.Point(nRad + 2), MyBase.Point(3 * nRad + 5), MyBase.Point(3 * nRad + 6), Color.Gray, Color.LightGray)
                'draw top side arch
                DrawRoundBrush(objG, nRad + 2, 3 * nRad + 5)

                'draw bottom bar
                DrawBrush(objG, MyBase.Point(2 * nRad + 2), MyBase.Point(2 * nRad + 3), MyBase.Point(2 * nRad + 4), MyBase.Point(2 * nRad + 5), Color.Gray, Color.LightGray)

            End If
        End If
        ' The base drawing comes after the fill, so whatever it paints lies on top of the
        ' gradient.
        MyBase.Draw(objG)
    End Sub

End Class
