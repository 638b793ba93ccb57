' Builds the cross-section picture of a foam part from polygons, rectangles and lines added to the
' base picture. The constructor binds the viewport and then picks one builder by element: main
' type VT first, then an IHit2Element, then an IHTElement, and otherwise a plain rectangle. The
' Hit2 and HT builders draw a lower and an upper white outer contour, each with a light yellow
' inset contour. Every inset point is computed by index from the finished outer polygon. The HT
' builder can also insert a band between the two contours. The VT builder draws one light yellow
' outline from constant segments, and only its straight vertical runs stretch with the foam
' height.
Imports SellaVia.Common
Imports SellaVia.ViewGraphic
Imports HIT.Contract

<Serializable>
Public Class PolystyrolFoamCut
    Inherits vp_PartPicture
    ''' <summary>
    ''' Outer and inner contours of the lower and upper shapes; the inner points are taken from the
    ''' outer ones by index, so the outer point order below is what the insets rely on.
    ''' </summary>
    Private _outsideBottom As vp_Polygon
    Private _outsideTop As vp_Polygon
    Private _insideBottom As vp_Polygon
    Private _insideTop As vp_Polygon
    ''' <summary>
    ''' Geometry values set by each builder before drawing: _ns is the 13.5 corner step, _th the
    ''' height of the upper shape, and _bww and _cww the 2 and 2.5 inset widths of the inner
    ''' contours; the VT builder sets only _th.
    ''' </summary>
    Private _ns As Double
    Private _th As Double
    Private _cww As Double
    Private _bww As Double

    ''' <summary>
    ''' The viewport is assigned before any shape is added. VT is tested on the main type first, so
    ''' it takes precedence over the interface checks, and each branch exits once its shape is
    ''' built.
    ''' </summary>
    Public Sub New(element As IBaseInfo, polystyrolFoam As IPolystyrolFoam, viewPort As vp_Viewport)
        MyBase.Viewport = viewPort

        If element.Element.MainType = "VT" Then
            CreateVTElement(polystyrolFoam)
            Exit Sub
        ElseIf TypeOf element.Element Is IHit2Element Then
            CreateHit2Element(polystyrolFoam, element)
            Exit Sub
        ElseIf TypeOf element.Element Is IHTElement Then
            CreateHTElement(polystyrolFoam, element)
            Exit Sub
        End If

        ' Fallback for any other element: a Width by Height rectangle shifted left by half its
        ' width, so it is centred on x = 0.
        Dim BackBottom = New vp_Rectangle
        MyBase.Add(BackBottom)
        BackBottom.SetValue(0, 0, polystyrolFoam.Width, polystyrolFoam.Height)
        BackBottom.Move(-polystyrolFoam.Width / 2, 0)
        BackBottom.FillColor = Color.LightYellow
    End Sub

    Private Sub CreateHit2Element(polystyrolFoam As IPolystyrolFoam, element As IBaseInfo)
        ' 生成底部外轮廓
        _outsideBottom = New vp_Polygon
        _outsideTop = New vp_Polygon
        _insideBottom = New vp_Polygon
        _insideTop = New vp_Polygon
        ' All four polygons are added empty, in this order, and receive their points afterwards.
        MyBase.Add(_outsideBottom)
        MyBase.Add(_outsideTop)
        MyBase.Add(_insideBottom)
        MyBase.Add(_insideTop)

        _ns = 13.5
        ' _th is 30 for main type ZV and 50 otherwise, then raised by 20 when the type's sixth
        ' dash part is 50; for example, ZV with type A-B-C-D-E-50 gives 50.
        _th = IIf(element.Element.MainType = "ZV", 30.0, 50.0)

        Dim typeString As String() = element.Type.Split("-"c)

        ' For types other than DD, the sixth part is read only when the type has exactly six
        ' parts; for DD it is read directly and must be the text 50.
        If element.Element.MainType <> "DD" Then
            If typeString.GetUpperBound(0) = 5 Then
                If System.Math.Abs(Convert.ToDouble(typeString(5)) - 50) < 0.0001 Then _th += 20
            End If
        Else
            If typeString(5) = "50" Then
                If System.Math.Abs(Convert.ToDouble(typeString(5)) - 50) < 0.0001 Then _th += 20
            End If
        End If
        _bww = 2
        _cww = 2.5

        Dim outerLine, outerLine1, outerLine2, outerLine3, outerLine4 As vp_Line

        ' Trace with Width 100, Height 200 and _th 50, after the move: (-50,0), (50,0),
        ' (63.5,13.5), (50,13.5), (50,150), (-50,150), (-50,13.5), (-63.5,13.5). The 13.5 steps
        ' stick out on both sides, and the vertical runs stop _th below the full height.
        _outsideBottom.NewPoint(0, 0)
        _outsideBottom.NewPointDelta(polystyrolFoam.Width, 0)
        _outsideBottom.NewPointDelta(_ns, _ns)
        _outsideBottom.NewPointDelta(-_ns, 0)
        _outsideBottom.NewPointDelta(0, polystyrolFoam.Height - _ns - _th)
        _outsideBottom.NewPointDelta(-polystyrolFoam.Width, 0)
        _outsideBottom.NewPointDelta(0, _th - polystyrolFoam.Height + _ns)
        _outsideBottom.NewPointDelta(-_ns, 0)
        _outsideBottom.Move(-polystyrolFoam.Width / 2, 0)
        _outsideBottom.FillColor = Color.White

        ' The upper contour starts at the lower one's upper left point, so the two share the edge
        ' at Height minus _th, and it mirrors the steps to reach Height; with the values above it
        ' runs through (-50,150), (50,150), (50,186.5), (63.5,186.5), (50,200), (-50,200),
        ' (-63.5,186.5) and (-50,186.5).
        _outsideTop.NewPoint(_outsideBottom.Point(5).X, _outsideBottom.Point(5).Y)
        _outsideTop.NewPointDelta(polystyrolFoam.Width, 0)
        _outsideTop.NewPointDelta(0, _th - _ns)
        _outsideTop.NewPointDelta(_ns, 0)
        _outsideTop.NewPointDelta(-_ns, _ns)
        _outsideTop.NewPointDelta(-polystyrolFoam.Width, 0)
        _outsideTop.NewPointDelta(-_ns, -_ns)
        _outsideTop.NewPointDelta(_ns, 0)
        _outsideTop.FillColor = Color.White

        ' For -COR types, dashed lines extend the bottom edge, bottom step, top edge and top step
        ' to the right by Length minus Width, and a fifth line joins their ends. The step lines
        ' are shortened by _ns, so all four lines end at the same x; for example, Width 100 and
        ' Length 600 give an end x of 550.
        If element.Type.Contains("-COR") Then
            outerLine = New vp_Line
            outerLine1 = New vp_Line
            outerLine.LineStyle = Drawing2D.DashStyle.Dash
            outerLine1.LineStyle = Drawing2D.DashStyle.Dash
            outerLine2 = New vp_Line
            outerLine3 = New vp_Line
            outerLine2.LineStyle = Drawing2D.DashStyle.Dash
            outerLine3.LineStyle = Drawing2D.DashStyle.Dash
            outerLine4 = New vp_Line
            outerLine4.LineStyle = Drawing2D.DashStyle.Dash
            MyBase.Add(outerLine)
            MyBase.Add(outerLine2)
            MyBase.Add(outerLine1)
            MyBase.Add(outerLine3)
            MyBase.Add(outerLine4)
            outerLine.SetValue(_outsideBottom.Point(1), New vp_Point(_outsideBottom.Point(1).X + polystyrolFoam.Length - polystyrolFoam.Width, _outsideBottom.Point(1).Y))
            outerLine2.SetValue(_outsideTop.Point(4), New vp_Point(_outsideTop.Point(4).X + polystyrolFoam.Length - polystyrolFoam.Width, _outsideTop.Point(4).Y))
            outerLine1.SetValue(_outsideBottom.Point(2), New vp_Point(_outsideBottom.Point(2).X + polystyrolFoam.Length - polystyrolFoam.Width - _ns, _outsideBottom.Point(2).Y))
            outerLine3.SetValue(_outsideTop.Point(3), New vp_Point(_outsideTop.Point(3).X + polystyrolFoam.Length - polystyrolFoam.Width - _ns, _outsideTop.Point(3).Y))
            outerLine4.SetValue(outerLine2.EndPoint, outerLine.EndPoint)
        End If

        ' Each inner point offsets the outer point of the same index inward by _cww or _bww; for
        ' example, outer point 2 at (63.5,13.5) becomes (57.25,11).
        _insideBottom.NewPoint(_outsideBottom.Point(0).X + _cww / 2, _outsideBottom.Point(0).Y + _cww)
        _insideBottom.NewPoint(_outsideBottom.Point(1).X - _cww / 2, _outsideBottom.Point(1).Y + _cww)
        _insideBottom.NewPoint(_outsideBottom.Point(2).X - _cww * 2 - _cww / 2, _outsideBottom.Point(2).Y - _cww)
        _insideBottom.NewPoint(_outsideBottom.Point(3).X - _bww, _outsideBottom.Point(3).Y - _cww)
        _insideBottom.NewPoint(_outsideBottom.Point(4).X - _bww, _outsideBottom.Point(4).Y - _bww)
        _insideBottom.NewPoint(_outsideBottom.Point(5).X + _bww, _outsideBottom.Point(5).Y - _bww)
        _insideBottom.NewPoint(_outsideBottom.Point(6).X + _bww, _outsideBottom.Point(6).Y - _cww)
        _insideBottom.NewPoint(_outsideBottom.Point(7).X + 2 * _cww + _cww / 2, _outsideBottom.Point(7).Y - _cww)
        _insideBottom.FillColor = Color.LightYellow

        ' Same inset scheme for the upper contour, mirrored vertically.
        _insideTop.NewPoint(_outsideTop.Point(0).X + _bww, _outsideTop.Point(0).Y + _bww)
        _insideTop.NewPoint(_outsideTop.Point(1).X - _bww, _outsideTop.Point(1).Y + _bww)
        _insideTop.NewPoint(_outsideTop.Point(2).X - _bww, _outsideTop.Point(2).Y + _cww)
        _insideTop.NewPoint(_outsideTop.Point(3).X - _cww * 2 - _cww / 2, _outsideTop.Point(3).Y + _cww)
        _insideTop.NewPoint(_outsideTop.Point(4).X - _cww / 2, _outsideTop.Point(4).Y - _cww)
        _insideTop.NewPoint(_outsideTop.Point(5).X + _cww / 2, _outsideTop.Point(5).Y - _cww)
        _insideTop.NewPoint(_outsideTop.Point(6).X + 2 * _cww + _cww / 2, _outsideTop.Point(6).Y + _cww)
        _insideTop.NewPoint(_outsideTop.Point(7).X + _bww, _outsideTop.Point(7).Y + _cww)
        _insideTop.FillColor = Color.LightYellow
        ' With -COR, the whole picture is moved to x equal to minus half the Length minus _ns, for
        ' example -313.5 for Length 600, because with the extension it spans Length rather than
        ' Width.
        If element.Type.Contains("-COR") Then Me.MoveTo(-polystyrolFoam.Length / 2 - _ns, 0)
    End Sub
    ''' <summary>
    ''' Draws the same lower and upper contours as the Hit2 builder with _th fixed at 50, but an
    ''' element height h of 260 or more inserts a band of height th1 between them.
    ''' </summary>
    Private Sub CreateHTElement(polystyrolFoam As IPolystyrolFoam, element As IBaseInfo)
        ' 生成底部外轮廓
        _outsideBottom = New vp_Polygon
        _outsideTop = New vp_Polygon
        _insideBottom = New vp_Polygon
        _insideTop = New vp_Polygon

        Dim topBackBottom As New vp_Polygon
        Dim topBackBottomCutOut As New vp_Polygon

        MyBase.Add(_outsideBottom)
        MyBase.Add(_outsideTop)
        MyBase.Add(_insideBottom)
        MyBase.Add(_insideTop)

        _ns = 13.5
        _th = 50

        Dim th1 = 0.0

        ' th1 rises by 10 for each step of 10 in h, from 10 at 260 to 100 at 350; any other h
        ' leaves it at 0.
        Select Case element.Element.h
            Case 260
                th1 = 10
            Case 270
                th1 = 20
            Case 280
                th1 = 30
            Case 290
                th1 = 40
            Case 300
                th1 = 50
            Case 310
                th1 = 60
            Case 320
                th1 = 70
            Case 330
                th1 = 80
            Case 340
                th1 = 90
            Case 350
                th1 = 100
        End Select

        _bww = 2
        _cww = 2.5

        _outsideBottom.NewPoint(0, 0)
        _outsideBottom.NewPointDelta(polystyrolFoam.Width, 0)
        _outsideBottom.NewPointDelta(_ns, _ns)
        _outsideBottom.NewPointDelta(-_ns, 0)
        ' The lower vertical run is shortened by th1, so the total height stays Height; for
        ' example, Height 400 and h 300 give th1 50, and the run ends at y 300.
        _outsideBottom.NewPointDelta(0, polystyrolFoam.Height - _ns - _th - th1)
        _outsideBottom.NewPointDelta(-polystyrolFoam.Width, 0)
        _outsideBottom.NewPointDelta(0, _th - polystyrolFoam.Height + _ns + th1)
        _outsideBottom.NewPointDelta(-_ns, 0)
        _outsideBottom.Move(-polystyrolFoam.Width / 2, 0)
        _outsideBottom.FillColor = Color.White

        ' The band is a Width by th1 quadrilateral sitting on the lower contour, covering y 300 to
        ' 350 in the example above.
        If element.Element.h >= 260 Then
            MyBase.Add(topBackBottom)
            topBackBottom.NewPoint(_outsideBottom.Point(5).X, _outsideBottom.Point(5).Y)
            topBackBottom.NewPointDelta(polystyrolFoam.Width, 0)
            topBackBottom.NewPointDelta(0, th1)
            topBackBottom.NewPointDelta(-polystyrolFoam.Width, 0)
        End If

        ' The upper contour starts at the band's upper left corner when the band exists; otherwise
        ' it starts directly on the lower contour, as in the Hit2 builder.
        If element.Element.h >= 260 Then
            _outsideTop.NewPoint(topBackBottom.Point(3).X, topBackBottom.Point(3).Y)
        Else
            _outsideTop.NewPoint(_outsideBottom.Point(5).X, _outsideBottom.Point(5).Y)
        End If

        _outsideTop.NewPointDelta(polystyrolFoam.Width, 0)
        _outsideTop.NewPointDelta(0, _th - _ns)
        _outsideTop.NewPointDelta(_ns, 0)
        _outsideTop.NewPointDelta(-_ns, _ns)
        _outsideTop.NewPointDelta(-polystyrolFoam.Width, 0)
        _outsideTop.NewPointDelta(-_ns, -_ns)
        _outsideTop.NewPointDelta(_ns, 0)
        _outsideTop.FillColor = Color.White

        _insideBottom.NewPoint(_outsideBottom.Point(0).X + _cww / 2, _outsideBottom.Point(0).Y + _cww)
        _insideBottom.NewPoint(_outsideBottom.Point(1).X - _cww / 2, _outsideBottom.Point(1).Y + _cww)
        _insideBottom.NewPoint(_outsideBottom.Point(2).X - _cww * 2 - _cww / 2, _outsideBottom.Point(2).Y - _cww)
        _insideBottom.NewPoint(_outsideBottom.Point(3).X - _bww, _outsideBottom.Point(3).Y - _cww)
        _insideBottom.NewPoint(_outsideBottom.Point(4).X - _bww, _outsideBottom.Point(4).Y - _bww)
        _insideBottom.NewPoint(_outsideBottom.Point(5).X + _bww, _outsideBottom.Point(5).Y - _bww)
        _insideBottom.NewPoint(_outsideBottom.Point(6).X + _bww, _outsideBottom.Point(6).Y - _cww)
        _insideBottom.NewPoint(_outsideBottom.Point(7).X + 2 * _cww + _cww / 2, _outsideBottom.Point(7).Y - _cww)
        _insideBottom.FillColor = Color.LightYellow

        ' The band's inset is _bww on all four sides.
        If element.Element.h >= 260 Then
            MyBase.Add(topBackBottomCutOut)
            topBackBottomCutOut.NewPoint(topBackBottom.Point(0).X + _bww, topBackBottom.Point(0).Y + _bww)
            topBackBottomCutOut.NewPoint(topBackBottom.Point(1).X - _bww, topBackBottom.Point(1).Y + _bww)
            topBackBottomCutOut.NewPoint(topBackBottom.Point(2).X - _bww, topBackBottom.Point(2).Y - _bww)
            topBackBottomCutOut.NewPoint(topBackBottom.Point(3).X + _bww, topBackBottom.Point(3).Y - _bww)
            topBackBottomCutOut.FillColor = Color.LightYellow
        End If

        _insideTop.NewPoint(_outsideTop.Point(0).X + _bww, _outsideTop.Point(0).Y + _bww)
        _insideTop.NewPoint(_outsideTop.Point(1).X - _bww, _outsideTop.Point(1).Y + _bww)
        _insideTop.NewPoint(_outsideTop.Point(2).X - _bww, _outsideTop.Point(2).Y + _cww)
        _insideTop.NewPoint(_outsideTop.Point(3).X - _cww * 2 - _cww / 2, _outsideTop.Point(3).Y + _cww)
        _insideTop.NewPoint(_outsideTop.Point(4).X - _cww / 2, _outsideTop.Point(4).Y - _cww)
        _insideTop.NewPoint(_outsideTop.Point(5).X + _cww / 2, _outsideTop.Point(5).Y - _cww)
        _insideTop.NewPoint(_outsideTop.Point(6).X + 2 * _cww + _cww / 2, _outsideTop.Point(6).Y + _cww)
        _insideTop.NewPoint(_outsideTop.Point(7).X + _bww, _outsideTop.Point(7).Y + _cww)
        _insideTop.FillColor = Color.LightYellow
    End Sub
    ''' <summary>
    ''' Builds one outline from constant segments; only the straight vertical runs use _th, which is
    ''' Height minus 154.5, so the outline lengthens with the foam height while the rest keeps its
    ''' size.
    ''' </summary>
    Private Sub CreateVTElement(polystyrolFoam As IPolystyrolFoam)
        Dim pgn = New vp_Polygon
        MyBase.Add(pgn)
        _th = polystyrolFoam.Height - 154.5
        Dim p As New vp_Point
        Dim p0 = New vp_Point
        Dim p1 = New vp_Point
        Dim p2 = New vp_Point

        pgn.NewPoint(32.5, 0)
        pgn.NewPointDelta(34 + 32.5, 0)
        pgn.CreateCurve(0, 1, 90, 40)
        pgn.NewPointDelta(0, 35 + 11.5)
        pgn.NewPointDelta(-29, 52)
        pgn.NewPointDelta(-21, 0)
        pgn.NewPointDelta(0, 7.5)
        pgn.NewPointDelta(-10, 0)
        pgn.NewPointDelta(0, 25)

        'CircularCut
        p0 = pgn.LastPoint
        ' The cut centre p lies 2.5 left of p2, which is the last point plus (29, 20). p1 sits on
        ' a 2.5 radius around p at 32 degrees off the vertical, about p plus (1.32, -2.12), and
        ' the first two CreateCurve arguments equal p minus p1.
        p2.X = p0.X + 30 - 1
        p2.Y = p0.Y + 22.5 - 2.5
        p.X = p2.X - 2.5
        p.Y = p2.Y
        p1.X = p.X + 2.5 * System.Math.Sin(32 * System.Math.PI / 180)
        p1.Y = p.Y - 2.5 * System.Math.Cos(32 * System.Math.PI / 180)
        pgn.NewPoint(p1)
        pgn.CreateCurve(-(2.5 * System.Math.Sin(32 * System.Math.PI / 180)), 2.5 * System.Math.Cos(32 * System.Math.PI / 180), 58, 20)

        ' A straight run of _th + 2.5, then an edge 70 wide, after which the other side returns
        ' with the mirrored segment lengths.
        pgn.NewPointDelta(0, _th + 2.5)
        pgn.NewPointDelta(-70, 0)
        pgn.NewPointDelta(0, -_th)
        pgn.NewPointDelta(0, -47.5)
        pgn.NewPointDelta(29, -52)
        pgn.NewPointDelta(21, 0)
        pgn.NewPointDelta(0, -7.5)
        pgn.NewPointDelta(10, 0)
        pgn.NewPointDelta(0, -25)

        'CircularCut
        p = New vp_Point
        p0 = New vp_Point
        p1 = New vp_Point
        p2 = New vp_Point

        p0 = pgn.LastPoint
        ' Mirror of the first cut: p2 is the last point minus (30, 20), p lies 2.5 right of it,
        ' and p1 is p minus the mirrored sine and cosine offsets; CreateCurve again receives p
        ' minus p1.
        p2.X = p0.X - 30
        p2.Y = p0.Y - 22.5 + 2.5
        p.X = p2.X + 2.5
        p.Y = p2.Y
        p1.X = p.X - 2.5 * System.Math.Sin(32 * System.Math.PI / 180)
        p1.Y = p.Y + 2.5 * System.Math.Cos(32 * System.Math.PI / 180)
        pgn.NewPoint(p1)
        pgn.CreateCurve(2.5 * System.Math.Sin(32 * System.Math.PI / 180), -(2.5 * System.Math.Cos(32 * System.Math.PI / 180)), 148, 20)

        pgn.FillColor = Color.LightYellow
        ' Shifts the finished outline 60 to the left.
        pgn.Move(-60, 0)
    End Sub
End Class
