' Draws a conduit section as a twelve-point polygon. Along the top it has a straight end, a slope,
' a middle run, a slope and a straight end, and the bottom mirrors this.
Imports HIT.Graphic
Imports HIT.Contract
Imports SellaVia.ViewGraphic

Namespace Global.RENVAREX.Graphic
<Serializable()> _
Public Class TensionBarPartConduitCut
    Inherits ATensionBarPart(Of ITensionBarPartConduit, vp_Polygon)

    Public Sub New(ByVal part As ITensionBarPartConduit, ByVal viewPort As vp_Viewport, ByVal partOffsetX As Double, ByVal partOffsetY As Double)
        MyBase.New(part, viewPort, partOffsetX, partOffsetY)
    End Sub

    Protected Overrides Sub SetContour(ByVal part As ITensionBarPartConduit, ByVal graphic As vp_Polygon, ByVal partOffsetX As Double, ByVal partOffsetY As Double)
        Dim startLengthCut As Double = part.EndLengthCut
        Dim skewLengthCut As Double = part.SkewLengthCut
        Dim middleLength As Double = part.Length - 2 * (part.EndLengthCut + part.SkewLengthCut)
        Dim diameter = (part.Diameter + 2 * part.T) / 2
        ' offset is never positive. The top moves by -offset and the bottom by offset over the
        ' middle, so the middle is twice the size of offset thicker than the ends. Example with
        ' Diameter 20, T 2 and H 16: diameter is 12 and offset is -4. With Length 100,
        ' EndLengthCut 10 and SkewLengthCut 5, middleLength is 70, and the x steps add back to
        ' 100.
        Dim offset = -Math.Abs(diameter - part.H / 2)

        'Oberkante 
        graphic.NewPoint(partOffsetX, partOffsetY)
        graphic.NewPointDelta(startLengthCut, 0)
        graphic.NewPointDelta(skewLengthCut, -offset)
        graphic.NewPointDelta(middleLength, 0)
        graphic.NewPointDelta(skewLengthCut, offset)
        graphic.NewPointDelta(startLengthCut, 0)

        'Unterkante 
        graphic.NewPointDelta(0, 2 * -diameter)
        graphic.NewPointDelta(-startLengthCut, 0)
        graphic.NewPointDelta(-skewLengthCut, offset)
        graphic.NewPointDelta(-middleLength, 0)
        graphic.NewPointDelta(-skewLengthCut, -offset)
        graphic.NewPointDelta(-startLengthCut, 0)
    End Sub
End Class
End Namespace
