Imports SellaVia.ViewGraphic
Imports HIT.Contract

'Da eigentlicher Ankerplan als cad element nicht dargestellt werden kann wird der Schnittplan zu hilfe gezogen
<Serializable>
Public Class AnchorsCut
    Inherits vp_PartPicture


    ''' <summary>
    ''' Centres the anchor by half of l and half of d2, then lifts it by the y of the first
    ''' dxPoint, so dxPoint needs at least one entry.
    ''' </summary>
    Public Sub New(ByVal anchors As IAnchors, ByVal viewPort As vp_Viewport)
        MyBase.New
        Me.Viewport = viewPort
        Dim anchorPart As New HIT.Graphic.Anchor(anchors.Anchor, viewPort)
        anchorPart.Move(-anchors.Anchor.l / 2, -anchors.Anchor.d2 / 2 + anchors.dxPoint(0).y)
        MyBase.Add(anchorPart)
    End Sub


End Class
