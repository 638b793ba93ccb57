' Service factory that returns a fresh ValidatingController on each CreateService call.
Imports SellaVia.Common

Public Class ValidatingControllerFactory
    Implements IServiceFactory

    Public Function CreateService() As IService Implements IServiceFactory.CreateService
        Return New ValidatingController()
    End Function
End Class
