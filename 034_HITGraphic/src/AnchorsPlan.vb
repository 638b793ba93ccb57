''' <summary>
''' Lays out a row of identical anchors. One template anchor is centred on the origin and passed to
''' Drive with 90. One clone is then added for each dxPoint entry, shifted by the running sum of the
''' dx values.
''' </summary>
<Serializable()>
Public Class AnchorsPlan
    Inherits SellaVia.ViewGraphic.vp_PartPicture

    Public Sub New(ByVal anchors As HIT.Contract.IAnchors, ByVal viewPort As SellaVia.ViewGraphic.vp_Viewport)
        Me.Viewport = viewPort

        Dim baseAnchor As New Anchor(anchors.Anchor, viewPort)
        CType(baseAnchor, SellaVia.ViewGraphic.vp_ViewBase).Move(-anchors.Anchor.l / 2, -anchors.Anchor.d2 / 2)
        baseAnchor.Drive(New SellaVia.ViewGraphic.vp_Point, 90)
        Dim dx As Double = 0
        ' Example: dx values 0, 150, 150 put clones at x 0, 150 and 300. The template itself is
        ' never added, and with no entries the picture stays empty.
        For i = 0 To anchors.dxPoint.Count - 1
            Dim anchorClone As Anchor = baseAnchor.Clone
            Me.Add(anchorClone)
            dx = dx + anchors.dxPoint(i).dx
            CType(anchorClone, SellaVia.ViewGraphic.vp_ViewBase).Move(dx, 0)
        Next
    End Sub
End Class
