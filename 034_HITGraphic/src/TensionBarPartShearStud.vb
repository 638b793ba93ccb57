' Draws a stepped stud as a six-point polygon. A base of height ds1 tapers over length l1 to a
' shank of height ds2 and length l2; in cut views the outline is also turned by the part's
' rotation. The constructor builds the outline, then picks a blue colour pair for stainless steel
' and a gray pair otherwise, and DrawBrush fills the outline with that pair. LineStartPoint and
' LineEndPoint expose the two corners where the taper meets the shank.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports SellaVia.ViewGraphic
Imports HIT.Contract
' ---------------------------------------------------------------------------------- 
'  Class //TensionBarPartShearStud// 
'  Klasse zur Darstellung eines Bauteils "Bolzendorn" bzw. "Kerndorn" 
'  Kapselt die Property-Methoden für die Zeichenoperationen 
' ---------------------------------------------------------------------------------- 
<Serializable()>
Public Class TensionBarPartShearStud
    Inherits ATensionBarPart(Of ITensionBarPartShearStud, vp_Polygon)

    Private Color1 As Color
    Private Color2 As Color
    Private _lineStartPoint As SellaVia.ViewGraphic.vp_Point 'ehemals nach li_start
    Private _lineEndPoint As SellaVia.ViewGraphic.vp_Point


    Private _isCut As Boolean = True

    ' ----------------------------------------------- 
    '  Konstruktor 
    ' ----------------------------------------------- 
    Public Sub New(part As ITensionBarPartShearStud, isCut As Boolean, ByVal viewPort As vp_Viewport, partOffsetX As Double, partOffsetY As Double)
        ' _isCut is assigned before SetContour because SetContour reads it. The colours are only
        ' used when drawing, so they can be set afterwards.
        MyBase.New(part, viewPort)
        m_graphic = New vp_Polygon(viewPort)
        _isCut = isCut
        SetContour(part, m_graphic, partOffsetX, partOffsetY)
        If part.IsStainlessSteel Then
            Color1 = Color.RoyalBlue
            Color2 = Color.DeepSkyBlue
        Else
            Color1 = Color.Gray
            Color2 = Color.LightGray
        End If
    End Sub

    ' ------------------------------------------------------------------------------ 
    '  ReadOnly Eigenschaft //li_start// 
    '  Liefert den Punkt links zur Berechnung der Mittellinie des Nockens 
    ' ------------------------------------------------------------------------------ 
    Public ReadOnly Property LineStartPoint() As vp_Point
        Get
            Return _lineStartPoint
        End Get
    End Property


    Public ReadOnly Property LineEndPoint() As vp_Point
        Get
            Return _lineEndPoint
        End Get
    End Property


    ' ------------------------------------------------------------------------------ 
    '  FUNKTION // SetContur // 
    '  Zweck: erzeugt die Konturpunkte des Bolzens im Polygon 
    ' ------------------------------------------------------------------------------ 
    Protected Overrides Sub SetContour(part As ITensionBarPartShearStud, graphic As vp_Polygon, partOffsetX As Double, partOffsetY As Double)
        ' Taking each delta from the previous point, an outline at the origin with ds1 = 20, ds2 =
        ' 10, l1 = 5 and l2 = 30 gives (0,0), (5,5), (35,5), (35,15), (5,15), (0,20). The shank is
        ' centred on the base height, and the last point sits ds1 above the first.
        MyBase.Add(graphic)
        graphic.NewPoint(partOffsetX, partOffsetY)
        graphic.NewPointDelta(part.l1, part.ds1 / 2 - part.ds2 / 2)
        graphic.NewPointDelta(part.l2, 0)
        graphic.NewPointDelta(0, part.ds2)
        graphic.NewPointDelta(-part.l2, 0)
        graphic.NewPointDelta(-part.l1, -part.ds2 / 2 + part.ds1 / 2)
        ' Only cut views are turned, about point 0 by the part's Rotation.
        If _isCut Then
            graphic.Drive(graphic.Point(0), part.Rotation)
        End If
        ' Both line points are read after any rotation, so they match the drawn outline; points 1
        ' and 4 are the two taper-to-shank corners.
        _lineStartPoint = graphic.Point(1)
        _lineEndPoint = graphic.Point(4)
    End Sub

    ''' <summary>
    ''' Ignores the colours passed in and uses the pair chosen from IsStainlessSteel. Draws only
    ''' outlines with at least three points. Unlike the length part there is no solid fallback: the
    ''' gradient always runs from screen point 0 towards the midpoint of points 0 and 5.
    ''' </summary>
    Protected Overrides Sub DrawBrush(g As Graphics, poly As vp_Polygon, Color1 As System.Drawing.Color, Color2 As System.Drawing.Color)
        Color1 = Me.Color1
        Color2 = Me.Color2
        Dim pnts() As PointF
        Dim p1 As PointF
        Dim i As Integer

        ReDim pnts(poly.Count - 1)
        Dim ie As Integer = pnts.GetUpperBound(0)
        If ie > 1 Then
            For i = 0 To ie
                Viewport.TransformPoint(poly.Point(i))
                pnts(i) = New PointF(poly.Point(i).XDraw, poly.Point(i).YDraw)
            Next
            p1 = New PointF((poly.Point(0).XDraw + poly.Point(poly.Count - 1).XDraw) / 2.0F, (poly.Point(0).YDraw + poly.Point(poly.Count - 1).YDraw) / 2.0F)

            Dim lBrush As System.Drawing.Drawing2D.LinearGradientBrush
            lBrush = New System.Drawing.Drawing2D.LinearGradientBrush(New PointF(poly.Point(0).XDraw, poly.Point(0).YDraw), p1, Color1, Color2)
            lBrush.WrapMode = System.Drawing.Drawing2D.WrapMode.TileFlipX
            g.FillPolygon(lBrush, pnts)
            lBrush.Dispose()
        End If
    End Sub
End Class
