' Draws a straight tension bar part as a rectangle, its length by its thickness ds, at the given
' offset. DrawBrush fills it with a gradient, or with a solid colour when the gradient's two
' screen points nearly coincide.
Option Strict Off
Option Explicit On

Imports System.Drawing

Imports SellaVia.ViewGraphic
Imports HIT.Contract

' --------------------------------------------------- 
'  Class // Koerperklasse "ClTensionBarPartLength" zur Darstellung von Laengen-Bauteilen 
'  Kapselt die Property-Methoden für die Zeichenoperationen 
' --------------------------------------------------- 
<Serializable()>
Public Class TensionBarPartLength
    Inherits ATensionBarPart(Of ITensionBarPartLength, vp_Rectangle)

    ' ----------------------------------------------- 
    '  Parameterbesetzende Konstruktormethode 
    ' ----------------------------------------------- 
    Public Sub New(part As ITensionBarPartLength, ByVal viewPort As vp_Viewport, partOffsetX As Double, partOffsetY As Double)
        MyBase.New(part, viewPort, partOffsetX, partOffsetY)
    End Sub

    ''' <summary>
    ''' The rectangle passed in must be a vp_RectangleP at runtime, or the DirectCast throws
    ''' InvalidCastException.
    ''' </summary>
    Protected Overrides Sub SetContour(part As ITensionBarPartLength, graphic As vp_Rectangle, partOffsetX As Double, partOffsetY As Double)
        DirectCast(graphic, vp_RectangleP).SetValueC(partOffsetX, partOffsetY, part.Length, part.ds)
    End Sub

    ''' <summary>
    ''' Draws only outlines with at least three points (ie &gt; 1). Every point is transformed to
    ''' screen coordinates first, and the gradient axis runs from the first draw point to p1.
    ''' </summary>
    Protected Overrides Sub DrawBrush(g As Graphics, poly As vp_Polygon, Color1 As System.Drawing.Color, Color2 As System.Drawing.Color)
        Dim pnts() As PointF
        Dim p1 As PointF
        Dim p2 As PointF
        Dim i As Integer

        ReDim pnts(poly.Count - 1)
        Dim ie As Integer = pnts.GetUpperBound(0)
        If ie > 1 Then
            For i = 0 To ie
                Viewport.TransformPoint(poly.Point(i))
                pnts(i) = New PointF(poly.Point(i).XDraw, poly.Point(i).YDraw)
            Next
            ' This is the midpoint of the first and last draw points, (x0 + xn) / 2.
            ' Example: x0 = 100 and xn = 140 give 120.
            p1 = New PointF((poly.Point(0).XDraw + poly.Point(poly.Count - 1).XDraw) / 2.0F, (poly.Point(0).YDraw + poly.Point(poly.Count - 1).YDraw) / 2.0F)
            p2 = New PointF(poly.Point(0).XDraw, poly.Point(0).YDraw)

            ' A linear gradient needs two distinct points, so when they lie less than 0.1 screen
            ' units apart, the polygon is filled solid with Color1 instead.
            If Geo.Distance(p2.X, p2.Y, p1.X, p1.Y) < 0.1 Then
                Dim Brush = New SolidBrush(Color1)
                g.FillPolygon(Brush, pnts)
                Brush.Dispose()
            Else
                Dim lBrush As System.Drawing.Drawing2D.LinearGradientBrush
                lBrush = New System.Drawing.Drawing2D.LinearGradientBrush(p2, p1, Color1, Color2)
                ' TileFlipX mirrors the gradient beyond p1, so the far side of the shape shades
                ' back towards Color1.
                lBrush.WrapMode = System.Drawing.Drawing2D.WrapMode.TileFlipX
                g.FillPolygon(lBrush, pnts)
                lBrush.Dispose()
            End If
        End If
    End Sub
End Class
