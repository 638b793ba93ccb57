' Builds the cross-section picture of a single bar for a 2D viewport. DSLsCut is a container: it
' creates one DSLCut, optionally mirrors it, then shifts it left by half its width and up by 15 so
' the section sits centered on the vertical axis. DSLCut picks one of two outline builders from
' the element type text and appends the outline to itself as a vp_Polygon child. At draw time it
' fills that polygon with a gray gradient before the base class draws its children. W is only
' meaningful after an outline builder has run, which the DSLCut constructor does before DSLsCut
' reads it.
Imports SellaVia.ViewGraphic
Imports System.Drawing.Drawing2D

Imports HIT.Contract
Imports System.Math

Imports SellaVia.Measurement
Imports SellaVia.Common
Imports FentaVan.Extensions
Imports HIT.Project


''' <summary>
''' DSLs切面圖形
''' </summary>
<Serializable()>
Public Class DSLsCut
    Inherits vp_PartPicture


    ''' <summary>
    ''' Only the first entry of DLSList is drawn, and an empty list makes the index throw. Example:
    ''' W = 200 moves the section 100 to the left, so it spans -100 to 100 horizontally, and 15 up.
    ''' </summary>
    Public Sub New(ByVal serviceContainer As IServiceProvider, ByVal dsls As IDSLs, ByVal viewPort As vp_Viewport, ByVal elementType As String)
        Me.Viewport = viewPort
        Dim cut = New DSLCut(serviceContainer, dsls.DLSList(0), viewPort, elementType)
        cut.Move(-cut.W / 2, 15.0R)
        Me.Add(cut)
    End Sub

    Public Sub New(ByVal serviceContainer As IServiceProvider, ByVal dsl As IDSL, ByVal viewPort As vp_Viewport, ByVal elementType As String)
        Me.Viewport = viewPort
        Dim cut = New DSLCut(serviceContainer, dsl, viewPort, elementType)
        ' Mirroring happens before the move, about the section's horizontal midpoint (W/2, 0), so
        ' the move that follows centers the flipped outline with the same offset as an unflipped
        ' one.
        If (dsl.Mirrored) Then
            cut.Mirror(New vp_Point(cut.W / 2, 0.0R), 90.0R)
        End If
        cut.Move(-cut.W / 2, 15.0R)
        Me.Add(cut)
    End Sub
End Class

''' <summary>
''' 單支鋼筋局部切面的繪圖方式
''' </summary>
<Serializable()>
Public Class DSLCut
    Inherits vp_PartPicture

    Private _contour As vp_Polygon
    Private _w As Double
    Private _h As Double
    Private _nw As Double
    Private _nh As Double
    Private _nth As Double
    Private _r1 As Double
    Private _r2 As Double
    Private _alpha As Double
    Private _nRad As Integer
    ''' <summary>
    ''' (_ntcx, _ntcy) equals _r2 times (cos α, sin α) with α = Asin(9/11.65), because sin(Asin(k))
    ''' is k; both builders pass it as the offset for the short closing curve.
    ''' </summary>
    Private _ntcx, _ntcy As Double

    '放置資料來源
    Private position As HitPosition

    '選擇保留接口
    ''' <summary>
    ''' ServiceContainer 做來獲取子服務物件或事件做註冊有需要時才用
    ''' </summary>
    Private ReadOnly m_serviceContainer As IServiceProvider

    Public Sub New(ByVal serviceContainer As IServiceProvider, ByVal dsl As IDSL, ByVal viewPort As vp_Viewport, ByVal elementType As String)
        '獲取接口
        Me.m_serviceContainer = serviceContainer.ThrowIfNull(NameOf(serviceContainer))
        ' CType throws InvalidCastException here when the view controller's Model is not a
        ' HitPosition.
        Me.position = CType(m_serviceContainer.GetService(Of IViewController)().Model, HitPosition)
        Me.Viewport = viewPort
        _contour = New vp_Polygon()
        Me.Add(_contour)
        ' The element type is matched anywhere in the text and case-sensitively, so any type
        ' containing MVX, ZVX or ZDX gets the X-type outline; a Nothing elementType throws.
        If (elementType.Contains("MVX") Or elementType.Contains("ZVX") Or elementType.Contains("ZDX")) Then
            createXTypeContour(dsl)
        Else
            createDefaultContour(dsl)
        End If
    End Sub

    '設定鋼筋斷面形狀，橋東為標準鋼筋
    Public Sub createDefaultContour(ByVal dsl As IDSL)
        _w = dsl.length 'realistic width: y
        _h = 83           'realistic height: x

        _nw = 12.5        'notch width y
        _nh = 30.5        'notch height x

        _nth = 4.0        'notch-thickness x

        _r1 = 30.8        'first radius
        _r2 = 3.5         'second radius

        ' _alpha is kept in degrees; the X-type builder converts it back to radians with π/180
        ' before calling Cos and Sin.
        _alpha = CDec(Asin(9.0 / 11.65) * 180.0 / Math.PI)  '50 Degree=0.872664625997165

        _nRad = 20

        _ntcx = CDec(Cos(Asin(9.0 / 11.65))) * _r2
        _ntcy = CDec((9.0 / 11.65) * _r2)

        ' From the leftward edge onward, every step repeats an earlier one with its delta negated,
        ' so the outline is point-symmetric and closes back at the origin. Example: a length of
        ' 300 gives a bottom edge of 287.5 and a straight rise of 83 - 30.5 = 52.5.
        _contour.NewPoint(0, 0)
        _contour.NewPointDelta(_w - _nw, 0)
        _contour.NewPointDelta(0, _h - _nh)
        _contour.CreateCurve(_r1, 0, -_alpha, _nRad)
        _contour.CreateCurve(-_ntcx, _ntcy, _alpha, _nRad)
        _contour.NewPointDelta(0, _nth)
        _contour.NewPointDelta(-_w + _nw, 0)
        _contour.NewPointDelta(0, -_h + _nh)
        _contour.CreateCurve(-_r1, 0, -_alpha, _nRad)
        _contour.CreateCurve(_ntcx, -_ntcy, _alpha, _nRad)
    End Sub

    '設定鋼筋斷面形狀，大洲支鋼筋為標準鋼筋
    Public Sub createXTypeContour(ByVal dsl As IDSL)
        _w = dsl.length 'realistic width: y
        _h = 83           'realistic height: x

        _nw = 12.5        'notch width y
        _nh = 30.5        'notch height x

        _nth = 4.0        'notch-thickness x

        _r1 = 30.8        'first radius
        _r2 = 3.5         'second radius

        _alpha = CDec(Asin(9.0 / 11.65) * 180.0 / Math.PI)  '50 Degree=0.872664625997165

        _nRad = 20

        _ntcx = CDec(Cos(Asin(9.0 / 11.65))) * _r2
        _ntcy = CDec((9.0 / 11.65) * _r2)

        ' Unlike the default outline, both long edges use the full length and each end side gets a
        ' notch, leaving a straight side of 83 - 2 × 30.5 = 22 between the curve pairs; the
        ' closing half again negates every delta of the first half.
        _contour.NewPoint(0, 0)
        _contour.NewPointDelta(_w, 0)
        _contour.NewPointDelta(0, _nth)
        _contour.CreateCurve(-_r2, 0, _alpha, _nRad)
        _contour.CreateCurve(_r1 * Cos(_alpha * Math.PI / 180), _r1 * Sin(_alpha * Math.PI / 180), -_alpha, _nRad)
        _contour.NewPointDelta(0, _h - 2 * _nh)
        _contour.CreateCurve(_r1, 0, -_alpha, _nRad)
        _contour.CreateCurve(-_ntcx, _ntcy, _alpha, _nRad)
        _contour.NewPointDelta(0, _nth)
        _contour.NewPointDelta(-_w, 0)
        _contour.NewPointDelta(0, -_nth)
        _contour.CreateCurve(_r2, 0, _alpha, _nRad)
        _contour.CreateCurve(-_r1 * Cos(_alpha * Math.PI / 180), -_r1 * Sin(_alpha * Math.PI / 180), -_alpha, _nRad)
        _contour.NewPointDelta(0, -_h + 2 * _nh)
        _contour.CreateCurve(-_r1, 0, -_alpha, _nRad)
        _contour.CreateCurve(_ntcx, -_ntcy, _alpha, _nRad)
    End Sub


    ''' <summary>
    ''' W is the bar length taken from the DSL, and DSLsCut halves it to center the section.
    ''' </summary>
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

    Public ReadOnly Property NH As Double
        Get
            Return _nh
        End Get
    End Property

    Public ReadOnly Property NTH As Double
        Get
            Return _nth
        End Get
    End Property

    Public Overrides Sub Draw(ByRef objG As System.Drawing.Graphics)
        Dim Points(_contour.Count - 1) As PointF 'In drawing space
        ' With fewer than three points there is no area to fill, so only the base drawing runs.
        If Points.GetUpperBound(0) > 1 Then
            For i As Integer = 0 To Points.GetUpperBound(0)
                ' TransformPoint fills each point's drawing coordinates for the current viewport,
                ' so this loop must finish before the gradient endpoints are read.
                Me.Viewport.TransformPoint(_contour.Point(i))
                Points(i) = New PointF(_contour.Point(i).XDraw, _contour.Point(i).YDraw)
            Next i

            Dim Color1, Color2 As Color
            Color1 = System.Drawing.Color.Gray
            Color2 = System.Drawing.Color.LightGray

            ' The gradient runs from point 0 to the midpoint of points 0 and 11, so the contour
            ' needs at least twelve points. TileFlipX mirrors the gradient beyond that midpoint so
            ' the shading repeats back and forth, and Using disposes the brush after the fill.
            Using br As New System.Drawing.Drawing2D.LinearGradientBrush(New PointF(_contour.Point(0).XDraw, _contour.Point(0).YDraw),
                                          New PointF((_contour.Point(0).XDraw + _contour.Point(11).XDraw) / 2.0F,
                                                     (_contour.Point(0).YDraw + _contour.Point(11).YDraw) / 2.0F),
                                          Color1, Color2)
                br.WrapMode = System.Drawing.Drawing2D.WrapMode.TileFlipX
                objG.FillPolygon(br, Points)
            End Using
        End If
        MyBase.Draw(objG)
    End Sub

End Class
