' Empty picture base shared by the tension bar plan layouts.
Imports SellaVia.math
Imports SellaVia.ViewGraphic
Public Class TensionBarPlanBase
	Inherits vp_PartPicture

	Public Sub New()

	End Sub

End Class
