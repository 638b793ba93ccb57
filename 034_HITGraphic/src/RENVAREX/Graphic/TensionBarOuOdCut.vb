' Builds side-section pictures of tension bars whose parts include arc lists. TensionBarsOuOdCut
' places up to two bars as the plain cut does, but centres them on the middle of the fourth part,
' found by GetMidpoint. TensionBarOuOdCut turns each part into a picture. After an arc list it
' carries both x and y forward, so a following shear stud starts at the list's end point.
Imports HIT.Graphic
Imports HIT.Contract
Imports SellaVia.ViewGraphic

Namespace Global.RENVAREX.Graphic
<Serializable()> _
Public Class TensionBarsOuOdCut
    Inherits TensionBarCutBase


    Public Sub New(ByVal tensionBars As ITensionBarList, ByVal baseInfo As IBaseInfo, ByVal poly As IPolystyrolFoam, ByVal viewPort As vp_Viewport)
        Me.Viewport = viewPort
        Dim bar As ITensionBar = tensionBars(0)
        Dim minX, totalHeight As Double
        bar.GetBounds(minX, totalHeight)
        totalHeight = bar.GetGreatestLengthDiameter()
        Dim vb As TensionBarOuOdCut = New TensionBarOuOdCut(bar, viewPort)
        ' Shifts left by the midpoint distance, so the middle of the fourth part lands at x 0.
        vb.Move(-GetMidpoint(bar), bar.CutOffset.y + totalHeight / 2)
        Me.Add(vb)
        If tensionBars.Count > 1 AndAlso tensionBars(1).PlanDelta.dx = 0 Then
            bar = tensionBars(1)
            vb = New TensionBarOuOdCut(bar, viewPort)
            bar.GetBounds(minX, totalHeight)
            totalHeight = bar.GetGreatestLengthDiameter()

            vb.Move(-GetMidpoint(bar), bar.CutOffset.y + totalHeight - totalHeight / 2)
            Me.Add(vb)
        End If
    End Sub

    ''' <summary>
    ''' Adds the lengths of parts 0 to 3 and subtracts half of the last one. Example with lengths
    ''' 10, 20, 30 and 40: 100 - 20 = 80. Each of the first four parts is assigned to an
    ''' ITensionBarPartLength, so the bar needs at least four parts and those must be length parts.
    ''' </summary>
    Private Function GetMidpoint(bar As ITensionBar) As Double
        Dim prevPart As ITensionBarPartLength
        Dim mpos As Double = 0
        For i As Integer = 0 To 3
            prevPart = bar.Part(i)
            mpos += prevPart.Length
            mpos -= CDbl(IIf(i = 3, prevPart.Length / 2, 0))
        Next
        Return mpos
    End Function
End Class


<Serializable()> _
Public Class TensionBarOuOdCut
    Inherits vp_PartPicture
    '#####################
    'Privat Members
    Private barPart As TensionBarPart

    Private partOffsetX As Double = 0
    Private partOffsetY As Double = 0

    Public Sub New(ByVal tensionBar As ITensionBar, ByVal viewPort As vp_Viewport)
        Me.Viewport = viewPort
        CreateBar(tensionBar)
    End Sub

    ''' <summary>
    ''' Parts are tested in order, with the list test before the arc test. Conduits and any other
    ''' part types are skipped without moving partOffsetX.
    ''' </summary>
    Protected Overridable Sub CreateBar(ByVal tensionBar As ITensionBar)
        Dim tensionBarPartPicture As ATensionBarPart
        Dim partOffsetX As Double = 0
        Dim partOffsetY As Double = 0
        Dim totalHeight As Double = tensionBar.GetGreatestLengthDiameter()

        For Each tensionBarPart As ITensionBarPart In tensionBar.Part
            If TypeOf tensionBarPart Is ITensionBarPartLength Then
                Dim tensionBarPartLength As ITensionBarPartLength = tensionBarPart
                partOffsetY = -totalHeight + (totalHeight - tensionBarPartLength.ds) / 2
                tensionBarPartPicture = New TensionBarPartLength(tensionBarPartLength, viewport, partOffsetX, partOffsetY)
                Me.Add(tensionBarPartPicture)
                partOffsetX += tensionBarPartLength.Length
            ElseIf TypeOf tensionBarPart Is ITensionBarPartList Then
                Dim tensionBarPartList As ITensionBarPartList = tensionBarPart
				' The arc list is centred with a fixed height of 10.5 in place of a part diameter.
				partOffsetY = -totalHeight + (totalHeight - 10.5) / 2
				tensionBarPartPicture = New TensionBarPartArcList(tensionBarPartList, True, viewport, partOffsetX, partOffsetY)
                Me.Add(tensionBarPartPicture)
                ' Both offsets advance to the arc list's end point. A following length or arc part
                ' resets y, but a shear stud keeps it.
                partOffsetX += DirectCast(tensionBarPartPicture, TensionBarPartArcList).EndPoint.X
                partOffsetY += DirectCast(tensionBarPartPicture, TensionBarPartArcList).EndPoint.Y
            ElseIf TypeOf tensionBarPart Is ITensionBarPartArc Then
                Dim tensionBarPartArc As ITensionBarPartArc = tensionBarPart
                partOffsetY = -totalHeight + (totalHeight - tensionBarPartArc.Radius) / 2
                tensionBarPartPicture = New TensionBarPartArc(tensionBarPartArc, viewport, partOffsetX, partOffsetY)
                Me.Add(tensionBarPartPicture)
                partOffsetX += tensionBarPartArc.ArcEnd
            ElseIf TypeOf tensionBarPart Is ITensionBarPartShearStud Then
                Dim tensionBarPartShearStud As ITensionBarPartShearStud = tensionBarPart

				' There is no y centring here; the stud uses whatever partOffsetY the previous
				' part left.
				tensionBarPartPicture = New TensionBarPartShearStud(tensionBarPartShearStud, True, viewport, partOffsetX, partOffsetY)
				Me.Add(tensionBarPartPicture)

				' A separate line joins the stud picture's line start and end points.
				Dim line As New vp_Line(Me.Viewport)
				line.SetValue(DirectCast(tensionBarPartPicture, TensionBarPartShearStud).LineStartPoint,
							  DirectCast(tensionBarPartPicture, TensionBarPartShearStud).LineEndPoint)
				Me.Add(line)

				partOffsetX += tensionBarPartShearStud.l1 + tensionBarPartShearStud.l2
			End If
		Next
    End Sub
End Class
End Namespace
