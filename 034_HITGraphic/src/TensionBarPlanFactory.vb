' Lays out tension bars in plan and draws their straight and conduit parts. TensionBarsPlan
' centres each bar on half its bound width, passes it to Drive with 90, and spaces bars by a
' running sum of their dx. TensionBarPlan places the parts of one bar left to right with a running
' X offset, skipping arcs. The conduit plan outline is a closed polygon that narrows in the
' middle.
Imports SellaVia.Math
Imports SellaVia.Measurement
Imports SellaVia.ViewGraphic
Imports HIT.Contract
Imports HIT.Math

<Serializable>
Public Class TensionBarsPlan
    Inherits TensionBarPlanBase

    Public Sub New(ByVal tensionBars As ITensionBarList, ByVal viewPort As vp_Viewport)
        Me.Viewport = viewPort
        Dim movingPos As Double = 0
        For i = 0 To tensionBars.Count - 1
            ' Bars with dx of 0.01 or less are skipped and do not advance the position.
            If tensionBars(i).PlanDelta.dx > 0.01 Then
                Dim planRow As New TensionBarPlan(tensionBars(i), viewPort)
                Dim bX, bY As Double
                tensionBars(i).GetBounds(bX, bY)
                bY = tensionBars(i).GetGreatestLengthDiameter()
                ' Centring uses half the bound width bX from GetBounds, unlike the OuOd layout,
                ' which uses GetMidpoint.
                planRow.Move(-bX / 2, 0)
                planRow.Drive(New vp_Point(), 90)
                Me.Add(planRow)
                movingPos += tensionBars(i).PlanDelta.dx
                planRow.Move(movingPos, 0)
            End If
        Next
    End Sub

End Class

<Serializable>
Public Class TensionBarPlan
    Inherits vp_PartPicture

    Public Sub New(ByVal tensionBar As ITensionBar, ByVal viewPort As vp_Viewport)
        Me.Viewport = viewPort
        CreateBar(tensionBar)
    End Sub

    Protected Overridable Sub CreateBar(ByVal tensionBar As ITensionBar)
        Dim partOffsetX As Double = 0
        Dim partOffsetY As Double = 0
        'Generate and add all parts
        For Each tbP As ITensionBarPart In tensionBar.Part
            If TypeOf tbP Is ITensionBarPartLength Then
                Dim tbpl As ITensionBarPartLength = CType(tbP, ITensionBarPartLength)
                ' This reduces to -tbP.ds / 2, so each straight part is centred on the axis.
                partOffsetY = -tensionBar.ds / 2 + (tensionBar.ds - tbP.ds) / 2
                Dim part As ATensionBarPart = New TensionBarPartLength(tbpl, Viewport, partOffsetX, partOffsetY)
                Me.Add(part)
                partOffsetX += tbpl.Length
            ElseIf TypeOf tbP Is ITensionBarPartArc Then
                ' Arc parts are neither drawn nor move the offset.
                Dim tbpa As ITensionBarPartArc = CType(tbP, ITensionBarPartArc)
            ElseIf TypeOf tbP Is ITensionBarPartConduit Then
                Dim tbpc As ITensionBarPartConduit = CType(tbP, ITensionBarPartConduit)
                partOffsetY = tbpc.Diameter / 2 + tbpc.T
                Dim part As ATensionBarPart = New TensionBarPartConduitPlan(tbpc, Viewport, partOffsetX, partOffsetY)
                Me.Add(part)
                partOffsetX += tbpc.Length
            End If
        Next
    End Sub
End Class

<Serializable>
Public Class TensionBarPartConduitPlan
    Inherits ATensionBarPart(Of ITensionBarPartConduit, vp_Polygon)

    Public Sub New(ByVal part As ITensionBarPartConduit, ByVal viewPort As vp_Viewport,
                   ByVal partOffsetX As Double, ByVal partOffsetY As Double)
        MyBase.New(part, viewPort, partOffsetX, partOffsetY)
    End Sub

    Protected Overrides Sub SetContour(ByVal part As ITensionBarPartConduit, ByVal graphic As vp_Polygon,
                                       ByVal partOffsetX As Double, ByVal partOffsetY As Double)
        ' Each end has a straight piece of x followed by a slope of the same length, so 4x +
        ' InnerLengthPlan equals Length; for example, Length 200 and InnerLengthPlan 120 give x =
        ' 20.
        Dim x As Double = (part.Length - part.InnerLengthPlan) / 4
        Dim y As Double = x
        Dim ri = (part.Diameter + 2 * part.T) / 2
        ' ri is the outer radius with T added on both sides, and Rad is how far each edge narrows:
        ' Diameter 20, T 2 and B 16 give ri 12 and Rad 4.
        Dim Rad As Double = Math.Abs(ri - part.B / 2)
        graphic.NewPoint(partOffsetX, partOffsetY)
        graphic.NewPointDelta(x, 0)
        graphic.NewPointDelta(y, -Rad)
        graphic.NewPointDelta(part.InnerLengthPlan, 0)
        graphic.NewPointDelta(y, Rad)
        graphic.NewPointDelta(x, 0)
        ' Drops the full outer diameter, 2 * ri, to the lower edge, which then mirrors the upper
        ' edge back to the start.
        graphic.NewPointDelta(0, 2 * -ri)
        graphic.NewPointDelta(-x, 0)
        graphic.NewPointDelta(-y, Rad)
        graphic.NewPointDelta(-part.InnerLengthPlan, 0)
        graphic.NewPointDelta(-y, -Rad)
        graphic.NewPointDelta(-x, 0)
    End Sub
End Class
