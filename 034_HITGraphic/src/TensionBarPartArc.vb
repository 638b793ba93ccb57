' Draws an arc part of a tension bar as a polygon outline. The part's material picks a blue or a
' grey colour pair, which is kept in the two fields. The sweep from ArcStart to ArcEnd sets the
' number of curve steps. The outline goes out along one curve, steps 10.5 in Y, and comes back
' along a curve of opposite sweep around the negated offset.
Imports System.Drawing
Imports SellaVia.Math
Imports SellaVia.Measurement
Imports SellaVia.ViewGraphic
Imports HIT.Contract
Imports HIT.Math

#Region "Bar creation Classes"
<Serializable>
Public Class TensionBarPartArc
    Inherits ATensionBarPart(Of ITensionBarPartArc, vp_Polygon)

    Dim Color1 As Color
    Dim Color2 As Color


    Public Sub New(ByVal part As ITensionBarPartArc, ByVal viewPort As vp_Viewport,
                   ByVal partOffsetX As Double, ByVal partOffsetY As Double)
        MyBase.New(part, viewPort, partOffsetX, partOffsetY)
    End Sub

    Protected Overrides Sub SetContour(ByVal part As ITensionBarPartArc, ByVal contur As vp_Polygon,
                                       ByVal partOffsetX As Double, ByVal partOffsetY As Double)
        Dim Rad As Double = part.Radius

        If part.IsStainlessSteel Then
            Color1 = Color.RoyalBlue
            Color2 = Color.DeepSkyBlue
        Else
            Color1 = Color.Gray
            Color2 = Color.LightGray
        End If

        If part.ArcStart <= part.ArcEnd Then
            Rad += part.Radius

        Else
            Rad -= part.Radius

        End If
        ' Same step rule as the shear bars: 90 degrees gives 10 steps.
        Dim Steps As Integer = CInt(Math.Ceiling(Math.Abs(part.ArcEnd - part.ArcStart)) / 9)


        contur.NewPoint(0, 0)
        contur.CreateCurve(partOffsetX, partOffsetY, part.ArcEnd - part.ArcStart, Steps)
        contur.NewPointDelta(0, 10.5)

        contur.CreateCurve(-partOffsetX, -partOffsetY, part.ArcStart - part.ArcEnd, Steps)

    End Sub

End Class
#End Region
