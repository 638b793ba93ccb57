' Base for managers taking part in validation: the constructor fetches the shared
' IValidatingController from the application services, and Handled reads and writes that
' controller's flag instead of keeping its own.
Imports SellaVia.Common
Imports HIT.Contract
Imports HIT.Services

Public MustInherit Class ValidatingManagerBase
	Implements IValidatingManager
	Protected ValidatingController As IValidatingController = Nothing
	Public MustOverride Sub ManagerValidating(ByVal sender As Object, ByVal e As ManagerValidatingEventArgs) Implements IValidatingManager.ManagerValidating

	Public Sub New()
		ValidatingController = CType(CType(ApplicationServices.GetInstance(), IApplicationServices).GetService(GetType(IValidatingController)), IValidatingController)
	End Sub

	Public Property Handled() As Boolean Implements IValidatingManager.Handled
		Get
			Return ValidatingController.Handled
		End Get
		Set(ByVal value As Boolean)
			ValidatingController.Handled = value
		End Set
	End Property
End Class
