Imports SellaVia.ViewGraphic
Imports HIT.Contract
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Imports SellaVia.Measurement
Imports HIT.Project

''' <summary>
''' DSL張力鋼筋的基礎類別
''' </summary>
<Serializable()>
Public Class ATensionBarPart
    Inherits vp_PartPicture

    ''' <summary>
    ''' 此pent為用在planview為張力鋼筋
    ''' </summary>
    ''' <remarks></remarks>
    Protected m_graphic As vp_Polygon

    ''' <summary>
    ''' 顏色數值1
    ''' </summary>
    Protected m_color1 As Color

    ''' <summary>
    ''' 顏色數值2
    ''' </summary>
    Protected m_color2 As Color

    ''' <summary>
    ''' This only stores the viewport. The colours and the polygon are set by the generic
    ''' subclass.
    ''' </summary>
    Protected Sub New(ByVal viewPort As vp_Viewport)
        Me.Viewport = viewPort
    End Sub
End Class

''' <summary>
''' LAP鋼筋圖形
''' </summary>
''' <remarks></remarks>
<Serializable()>
Public MustInherit Class ATensionBarPart(Of PartType As ITensionBarPart, GraphicType As {vp_Polygon, New})
    Inherits ATensionBarPart

    ''' <summary>
    ''' 建構子
    ''' </summary>
    ''' <param name="part">零件的角色(DSL或單支橋向鋼筋)</param>
    ''' <param name="viewPort">在那個視景下渲染</param>
    Protected Sub New(ByVal part As PartType,
                      ByVal viewPort As vp_Viewport)

        MyBase.New(viewPort)
        ' The colours are chosen once, at construction. Stainless steel gets a blue pair, any
        ' other steel a grey pair. A later change to IsStainlessSteel does not recolour the
        ' part.
        If (part.IsStainlessSteel) Then
            m_color1 = Drawing.Color.RoyalBlue
            m_color2 = Drawing.Color.DeepSkyBlue
        Else
            m_color1 = Drawing.Color.Gray
            m_color2 = Drawing.Color.LightGray
        End If
    End Sub
    ''' <summary>
    ''' 建構子
    ''' </summary>
    ''' <param name="part">零件的角色(DSL或單支橋向鋼筋)</param>
    ''' <param name="viewPort">在那個視景下渲染</param>
    ''' <param name="partOffsetX"></param>
    ''' <param name="partOffsetY"></param>
    Public Sub New(ByVal part As PartType,
                   ByVal viewPort As vp_Viewport,
                   ByVal partOffsetX As Double,
                   ByVal partOffsetY As Double)

        Me.New(part, viewPort)

        Dim lapBar = part

        If lapBar IsNot Nothing Then

            ' The New constraint on GraphicType lets this base create the polygon. SetContour
            ' is an overridable call made from a constructor, so an override runs before the
            ' derived class's field initialisers and constructor body.
            m_graphic = New GraphicType()
            Me.Add(m_graphic)

            SetContour(part, m_graphic, partOffsetX, partOffsetY)
            SetBounds()

        End If

    End Sub

    ''' <summary>
    ''' DSL橋向鋼筋獨特設定輪廓
    ''' </summary>
    ''' <param name="part">橋向鋼筋零件</param>
    ''' <param name="graphic"></param>
    ''' <param name="partOffsetX"></param>
    ''' <param name="partOffsetY"></param>
    Protected MustOverride Sub SetContour(ByVal part As PartType,
                                          ByVal graphic As GraphicType,
                                          ByVal partOffsetX As Double,
                                          ByVal partOffsetY As Double)

    ''' <summary>
    ''' 漸層顏色
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="poly"></param>
    ''' <param name="Color1"></param>
    ''' <param name="Color2"></param>
    Protected Overridable Sub DrawBrush(ByVal g As System.Drawing.Graphics, ByVal poly As vp_Polygon, ByVal Color1 As Drawing.Color, ByVal Color2 As Drawing.Color)

        ' An empty polygon gives a zero-length array. The fill needs at least three points,
        ' which means an upper bound above 1.
        Dim Points(poly.Count - 1) As PointF 'In drawing space

        If (Points.GetUpperBound(0) > 1) Then
            For i As Integer = 0 To Points.GetUpperBound(0)
                ' XDraw and YDraw are read straight after TransformPoint on the same point, so
                ' they use the current viewport mapping.
                Me.Viewport.TransformPoint(poly.Point(i))
                Points(i) = New PointF(poly.Point(i).XDraw, poly.Point(i).YDraw)
            Next i

            ' (x0+xn)/2 is used, so the gradient ends halfway between the
            ' first and last points. For example, x0=100 and xn=140 give 120.
            Dim p As New PointF((poly.Point(0).XDraw + poly.Point(poly.Count - 1).XDraw) / 2.0F,
                    (poly.Point(0).YDraw + poly.Point(poly.Count - 1).YDraw) / 2.0F)

            Dim br As New System.Drawing.Drawing2D.LinearGradientBrush(New PointF(poly.Point(0).XDraw, poly.Point(0).YDraw),
                                          p, Color1, Color2)
            ' TileFlipX mirrors the gradient past its midpoint end. The fill then runs Color1,
            ' Color2, Color1 across the bar, which shades it like a round section.
            br.WrapMode = System.Drawing.Drawing2D.WrapMode.TileFlipX
            g.FillPolygon(br, Points)
            br.Dispose()

        End If
    End Sub

    ''' <summary>
    ''' 繪製圖形
    ''' </summary>
    Public Overrides Sub Draw(ByRef objG As Graphics)

        ' The gradient fill is painted before the base draw, so outlines and child items land
        ' on top of it.
        DrawBrush(objG, m_graphic, m_color1, m_color2)

        'Call基底的繪圖顯示事件
        MyBase.Draw(objG)
    End Sub
End Class
