' Empty common base for TensionBarsCut and TensionBarsOuOdCut section drawings.
Imports HIT.Graphic
Namespace Global.RENVAREX.Graphic
Public Class TensionBarCutBase
	Inherits SellaVia.ViewGraphic.vp_PartPicture

    Sub New()
    End Sub
End Class
End Namespace
