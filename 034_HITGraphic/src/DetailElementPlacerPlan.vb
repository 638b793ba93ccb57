' Places one selected element's detail drawing into a plan picture and attaches a position marking
' to it. Place creates a DetailGraphicElementPlan and scales it. It then orients and offsets the
' drawing according to the laying section's direction and shifts it to the section's start point.
' Corner elements get an extra offset and a rotation. Last, Place builds a marking whose leader
' starts at the centre of the foam bounds. GetPositionMarking supplies the marking text by
' matching the element's type against the summary list. The marking points must be taken after
' every move and rotation, or the leader would point at the untransformed foam.
Imports HIT.Contract
Imports HIT.Project
Imports SellaVia.Measurement
Imports SellaVia.ViewGraphic
Imports System.Collections.Generic
Imports System.Linq

Friend NotInheritable Class DetailElementPlacerPlan
Public Sub New()
End Sub
Public Sub Place(picture As vp_PartPicture, element As SelectedElementInLayingSection, insulatingWidth As Linear, posElements As List(Of IHitSumElements), tmpPositionMarkingList As List(Of IMarking))

    Dim vpart As New DetailGraphicElementPlan(element.GraphicElement, picture.Viewport)
    picture.Add(vpart)
    ' The 0.001 scale puts the drawing in the same units as the metre values passed to Move below,
    ' where millimetre inputs are converted to metres or divided by 1000.
    vpart.Scaling(0.001, 0.001)

    Dim startXPosition = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(element.SelectedElement.xStart, Linear.mm)

    ' "x" keeps the orientation and shifts by half the insulating width in y. "y" rotates 90°
    ' about the origin, so the start offset goes into y. "-y" rotates -90° and adds the element
    ' length, so the element is anchored at its far end. Any other direction string skips this
    ' offset. Example for "x": xStart 1200 mm and width 0.08 m give Move(1.2, 0.04).
    Select Case element.LayingSection.Direction
        Case "x"
            vpart.Move(startXPosition.Value(Linear.m), insulatingWidth.Value(Linear.m) / 2)
        Case "y"
            vpart.Drive(New vp_Point, 90)
            vpart.Move(-insulatingWidth.Value(Linear.m) / 2, startXPosition.Value(Linear.m))
        Case "-y"
            Dim vEndX = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(element.SelectedElement.Element.Length, Linear.mm)
            vpart.Drive(New vp_Point, -90)
            vpart.Move(-insulatingWidth.Value(Linear.m) / 2, startXPosition.Value(Linear.m) + vEndX.Value(Linear.m))
    End Select

    ' The section start point is divided by 1000 like the millimetre values above. It is applied
    ' after the direction offset, so that offset ends up relative to the section start.
    vpart.Move(element.LayingSection.StartPoint.X / 1000, element.LayingSection.StartPoint.Y / 1000)

    ' Corner elements are shifted by the insulating width plus a fixed 5 cm in x and by the
    ' insulating width in y. They are then rotated about the section start by 180° plus their own
    ' rotation.
    If TypeOf element.SelectedElement.Element Is IHit2CornerElement Then
        Dim e2 As IHit2CornerElement = element.SelectedElement.Element
        Dim vAnker = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(5, Linear.cm)
        vpart.Move(-(insulatingWidth.Value(Linear.m) + vAnker.Value(Linear.m)), -insulatingWidth.Value(Linear.m))
        vpart.Drive(New vp_Point(element.LayingSection.StartPoint.X / 1000, element.LayingSection.StartPoint.Y / 1000), 180 + e2.Rotation.Value(Degree.DEG))
    End If

    Dim positionMarking = GetPositionMarking(posElements, element.SelectedElement.Element)
    Dim posPartOffset = New PositionMarkingWithReference(picture.Viewport)

    tmpPositionMarkingList.Add(posPartOffset)
    ' refPoint1 is the foam centre after all transforms. refPoint2 starts 0.25 to its right and is
    ' turned -45° around it, giving a diagonal leader.
    Dim refPoint1 = New vp_Point(vpart.PolystyrolFoam.Bounds.X + vpart.PolystyrolFoam.Bounds.Width / 2, vpart.PolystyrolFoam.Bounds.Y + vpart.PolystyrolFoam.Bounds.Height / 2)
    Dim refPoint2 = refPoint1.Clone()
    Geo.Move(refPoint2, 0.25, 0)
    Geo.DrivePoint_DEG(refPoint2, refPoint1, -45)

    posPartOffset.SetValues(refPoint2, refPoint1, positionMarking, element.SelectedElement.Element.Type)
End Sub

''' <summary>
''' Returns the Position of the first entry whose Type equals the element's Type. An empty list or
''' no match gives an empty string, which is then passed on as the marking text.
''' </summary>
Private Function GetPositionMarking(posElements As List(Of IHitSumElements), element As IHitElement) As String
    For i = 0 To posElements.Count - 1
        If posElements(i).Type.Equals(element.Type) Then
            Return posElements(i).Position
        End If
    Next

    Return String.Empty
End Function

End Class
