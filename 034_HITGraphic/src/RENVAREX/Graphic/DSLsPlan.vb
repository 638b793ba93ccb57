' Builds plan-view pictures of DSL parts. DSLsPlan walks the DSL list and builds one DSLPlan per
' entry. It mirrors and drives each part, then places it along the x axis by accumulating each
' entry's dxPoint.dx offset. DSLPlan traces a rounded outline from the part length into a polygon,
' sometimes with an inner polyline. It fills the outline with a gray gradient before the base
' class draws.
Imports HIT.Graphic
Imports SellaVia.ViewGraphic
Imports HIT.Contract
Namespace Global.RENVAREX.Graphic
<Serializable()> _
Public Class DSLsPlan
    Inherits vp_PartPicture

    ''' <summary>
    ''' Positions are cumulative, because xPos carries over from one DSL to the next. Example with H
    ''' 30: a first dx of 0 gives 15, and a second dx of 100 gives 115. Whenever xPos is exactly 0
    ''' at the start of an iteration, half the height is added again.
    ''' </summary>
    Public Sub New(ByVal dsls As IDSLs, ByVal viewPort As vp_Viewport, ByVal elementType As String)
        Viewport = viewPort
        Dim xPos As Double

        For Each d As IDSL In dsls.DLSList
            Dim dsl As New DSLPlan(d, viewPort, elementType)
            If d.Mirrored Then
                ' Mirroring uses half of W along x, the middle of the part's own length, and
                ' happens before the part is driven and moved.
                dsl.Mirror(New vp_Point(dsl.W / 2, 0), 90)
            End If
            dsl.Drive(New vp_Point(), 90)
            If xPos = 0 Then
                xPos += dsl.H / 2
            End If
            xPos += d.dxPoint.dx
            ' The y shift is minus half of W, the part length.
            dsl.Move(xPos, -dsl.W / 2)
            Me.Add(dsl)
        Next
    End Sub
End Class
<Serializable()> _
Public Class DSLPlan
    Inherits vp_PartPicture

    ''' <summary>
    ''' Shape parameters written by whichever contour builder runs. W, H and NW expose three of
    ''' them, and DSLsPlan uses W and H for placement.
    ''' </summary>
    Private _contour As vp_Polygon
    Private _w As Double
    Private _h As Double
    Private _nw As Double
    Private _r1 As Double
    Private _alpha As Double
    Private _nRad As Integer
    Private _sp As Double
    Public Sub New(ByVal dsl As IDSL, ByVal viewPort As vp_Viewport, ByVal elementType As String)
        Viewport = viewPort
        _contour = New vp_Polygon()
        Me.Add(_contour)
        ' Element types containing MVX, ZVX or ZDX get the outline without the inner polyline.
        ' Every other type gets the default outline plus that line.
        If elementType.Contains("MVX") Or elementType.Contains("ZVX") Or elementType.Contains("ZDX") Then
            createXTypeContour(dsl)
        Else
            createDefaultContour(dsl)
        End If
    End Sub
    Public ReadOnly Property W As Double
        Get
            Return _w
        End Get
    End Property
    Public ReadOnly Property H As Double
        Get
            Return _h
        End Get
    End Property
    Public ReadOnly Property NW As Double
        Get
            Return _nw
        End Get
    End Property
    Private Sub createDefaultContour(ByVal dsl As IDSL)
        _w = dsl.length
        _h = 30
        _nw = 12.5
        _sp = 3
        _r1 = 13.5
        _alpha = 90
        _nRad = 20
        ' The outline starts at nw and reaches w minus nw before the first curve. Example with w
        ' 100: points at 12.5, 25 and 87.5. The vertical offsets 13.5, 3 and 13.5 add up to 30,
        ' the value stored in _h.
        _contour.NewPoint(_nw, 0)
        _contour.NewPointDelta(_nw, 0)
        _contour.NewPointDelta(_w - 3 * _nw, 0)
        _contour.CreateCurve(0, _r1, _alpha, _nRad)
        _contour.NewPointDelta(0, _sp)
        _contour.CreateCurve(-_r1, 0, _alpha, _nRad)
        _contour.NewPointDelta(-(_w - 3 * _nw), 0)
        _contour.NewPointDelta(-_nw, 0)
        _contour.CreateCurve(0, -_r1, _alpha, _nRad)
        _contour.NewPointDelta(0, -_sp)
        _contour.CreateCurve(_r1, 0, _alpha, _nRad)
        ' The polyline starts at contour point 1, the second point added, and repeats the first
        ' curve pair with negative alpha.
        Dim myPolyline As New vp_PolyLine()
        Me.Add(myPolyline)
        myPolyline.CreatePoints(1)
        myPolyline.SetPoint(0, _contour.Point(1).X, _contour.Point(1).Y)
        myPolyline.CreateCurve(0, _r1, -_alpha, _nRad)
        myPolyline.NewPointDelta(0, _sp)
        myPolyline.CreateCurve(_r1, 0, -_alpha, _nRad)
    End Sub
    Private Sub createXTypeContour(ByVal dsl As IDSL)
        _w = dsl.length
        _h = 30
        _nw = 12.5
        _sp = 3
        _r1 = 13.5
        _alpha = 90
        _nRad = 20
        _contour.NewPoint(_nw, 0)
        _contour.NewPointDelta(_nw, 0)
        _contour.NewPointDelta(_w - 3 * _nw, 0)
        _contour.CreateCurve(0, _r1, _alpha, _nRad)
        _contour.NewPointDelta(0, _sp)
        _contour.CreateCurve(-_r1, 0, _alpha, _nRad)
        _contour.NewPointDelta(-(_w - 3 * _nw), 0)
        _contour.NewPointDelta(-_nw, 0)
        _contour.CreateCurve(0, -_r1, _alpha, _nRad)
        _contour.NewPointDelta(0, -_sp)
        _contour.CreateCurve(_r1, 0, _alpha, _nRad)
    End Sub
    Public Overrides Sub Draw(ByRef objG As System.Drawing.Graphics)
        ' One PointF is made per contour point. With fewer than three points nothing is filled,
        ' but MyBase.Draw still runs.
        Dim dP(_contour.Count - 1) As Drawing.PointF
        Dim iUBound As Integer
        Dim i As Integer

        iUBound = dP.GetUpperBound(0)
        If iUBound > 1 Then
            For i = 0 To iUBound
                ' Each point is transformed before XDraw and YDraw are read, so the fill follows
                ' the current viewport.
                Viewport.TransformPoint(_contour.Point(i))
                dP(i) = New Drawing.PointF(_contour.Point(i).XDraw, _
                _contour.Point(i).YDraw)
            Next
            Dim Color1 As Drawing.Color = Drawing.Color.Gray
            Dim Color2 As Drawing.Color = Drawing.Color.LightGray

            ' The gradient ends at the midpoint of points 0 and 11. Example:
            ' X0=100 and X11=140 give 120. The contour must have at least 12 points.
            Dim myBrush As New System.Drawing.Drawing2D.LinearGradientBrush(
                  dP(0), New Drawing.PointF((_contour.Point(0).XDraw + _contour.Point(11).XDraw) / 2, (_contour.Point(0).YDraw + _contour.Point(11).YDraw) / 2),
                  Color1, Color2)
            ' TileFlipX mirrors the gradient beyond its end point, so the shading runs back from
            ' light gray to gray across the rest of the polygon.
            myBrush.WrapMode = Drawing2D.WrapMode.TileFlipX
            objG.FillPolygon(myBrush, dP)
            myBrush.Dispose()
        End If
        ' Runs after the fill, so whatever the base draws lands on top of it.
        MyBase.Draw(objG)
    End Sub
End Class
End Namespace
