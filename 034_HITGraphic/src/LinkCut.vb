''' <summary>
''' Draws the link as a single left-open stirrup built from the first entry of StirrupList. It is
''' placed to the left of the foam section.
''' </summary>
<Serializable()>
Public Class LinkCut
    Inherits SellaVia.ViewGraphic.vp_PartPicture

    Public Sub New(ByVal links As HIT.Contract.ILinks, ByVal poly As Contract.IPolystyrolFoam, ByVal viewPort As SellaVia.ViewGraphic.vp_Viewport)
        Me.Viewport = viewPort

        Dim linkStirrup As New Stirrup
        Me.Add(linkStirrup)
        ' x = -l - 30 - Width/2 puts the stirrup's right end 30 units left of -Width/2. Example:
        ' l=200 and Width=80 give x=-270, so the right end lands at -70.
        linkStirrup.SetValues(New SellaVia.ViewGraphic.vp_Point(-links.StirrupList(0).l - 30 - poly.Width / 2, links.StirrupList(0).dxPoint.y + links.StirrupList(0).ds / 2), links.StirrupList(0).ds, links.StirrupList(0).l, links.StirrupList(0).height, Stirrup.OpenOn.Left)
        ' Switching from the default Top to Bottom moves the stirrup down by its bounds height.
        linkStirrup.VerticalAlignment = SellaVia.ViewGraphic.VerticalAlignment.Bottom

    End Sub

End Class
