' Builds side-section pictures of tension bars. TensionBarsCut places the first bar, and also the
' second bar when its plan delta dx is zero; each becomes a TensionBarCut. TensionBarCut walks the
' bar's parts in order and creates a picture for each length, arc, shear stud or conduit part. It
' advances an x offset by each part's extent so the parts line up end to end.
Imports HIT.Graphic
Imports HIT.Contract
Imports SellaVia.ViewGraphic

Namespace Global.RENVAREX.Graphic
<Serializable()> _
Public Class TensionBarsCut
	Inherits TensionBarCutBase


	Public Sub New(ByVal tensionBars As ITensionBarList, ByVal baseInfo As IBaseInfo, ByVal poly As IPolystyrolFoam, ByVal viewPort As vp_Viewport)
		Me.Viewport = viewPort
		' tensionBars(0) is read without a count check, so the list must hold at least one bar.
		Dim bar As ITensionBar = tensionBars(0)
		Dim minX, totalHeight As Double
		bar.GetBounds(minX, totalHeight)
        ' Only minX from GetBounds is used; the height comes from the greatest length diameter.
        totalHeight = bar.GetGreatestLengthDiameter()
        Dim vb As TensionBarCut = New TensionBarCut(bar, viewPort)
		' Shifts left by half of minX and up by CutOffset.y plus half the height.
		vb.Move(-minX / 2, bar.CutOffset.y + totalHeight / 2)
		Me.Add(vb)
		If tensionBars.Count > 1 AndAlso tensionBars(1).PlanDelta.dx = 0 Then
			bar = tensionBars(1)
			vb = New TensionBarCut(bar, viewPort)
            bar.GetBounds(minX, totalHeight)
            totalHeight = bar.GetGreatestLengthDiameter()

            ' totalHeight - totalHeight / 2 equals totalHeight / 2, so both bars get the same form
            ' of y shift. Example: a height of 20 and CutOffset.y of 5 give 15.
            vb.Move(-minX / 2, bar.CutOffset.y + totalHeight - totalHeight / 2)
			Me.Add(vb)
		End If
	End Sub
End Class


<Serializable()> _
Public Class TensionBarCut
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

	Protected Overridable Sub CreateBar(ByVal tensionBar As ITensionBar)
		Dim tensionBarPartPicture As ATensionBarPart
		Dim partOffsetX As Double = 0
		Dim partOffsetY As Double = 0
        Dim totalHeight As Double = tensionBar.GetGreatestLengthDiameter()

        ' Every part is centred inside a band of totalHeight below zero. Parts of any other type
        ' add no picture and leave partOffsetX unchanged.
        For Each tensionBarPart As ITensionBarPart In tensionBar.Part
			If TypeOf tensionBarPart Is ITensionBarPartLength Then
                Dim tensionBarPartLength As ITensionBarPartLength = tensionBarPart
                ' Example with totalHeight 20 and ds 12: -20 + (20 - 12) / 2 = -16.
                partOffsetY = -totalHeight + (totalHeight - tensionBarPartLength.ds) / 2
                tensionBarPartPicture = New TensionBarPartLength(tensionBarPartLength, viewport, partOffsetX, partOffsetY)
                Me.Add(tensionBarPartPicture)
                partOffsetX += tensionBarPartLength.Length
            ElseIf TypeOf tensionBarPart Is ITensionBarPartArc Then
                Dim tensionBarPartArc As ITensionBarPartArc = tensionBarPart
                partOffsetY = -totalHeight + (totalHeight - tensionBarPartArc.Radius) / 2
                tensionBarPartPicture = New TensionBarPartArc(tensionBarPartArc, viewport, partOffsetX, partOffsetY)
                Me.Add(tensionBarPartPicture)
                ' Arcs advance x by ArcEnd rather than by a length.
                partOffsetX += tensionBarPartArc.ArcEnd
            ElseIf TypeOf tensionBarPart Is ITensionBarPartShearStud Then
                Dim tensionBarPartShearStud As ITensionBarPartShearStud = tensionBarPart
				partOffsetY = -totalHeight + (totalHeight - tensionBarPartShearStud.ds2) / 2
                tensionBarPartPicture = New TensionBarPartShearStud(tensionBarPartShearStud, True, viewport, partOffsetX, partOffsetY)
                Me.Add(tensionBarPartPicture)
                partOffsetX += tensionBarPartShearStud.l1 + tensionBarPartShearStud.l2
			ElseIf TypeOf tensionBarPart Is ITensionBarPartConduit Then
				Dim tensionBarPartConduit As ITensionBarPartConduit = tensionBarPart
                Dim conduitHeight As Double = tensionBarPartConduit.Diameter + 2 * tensionBarPartConduit.T
                ' Unlike the other parts, this offset is never negative. Example with Diameter 10,
                ' T 2 and totalHeight 20: conduitHeight is 14 and the offset is 3.
                partOffsetY = Math.Abs(totalHeight - conduitHeight) / 2
                tensionBarPartPicture = New TensionBarPartConduitCut(tensionBarPartConduit, viewport, partOffsetX, partOffsetY)
                Me.Add(tensionBarPartPicture)
                partOffsetX += tensionBarPartConduit.Length
            End If
        Next
	End Sub
End Class
End Namespace
