' Service factory whose CreateService returns a new HitSelectionObjectFactory on every call.
Imports SellaVia.Common

Public Class HitSelectionObjectFactoryFactory
    Implements IServiceFactory

    Public Function CreateService() As IService Implements IServiceFactory.CreateService
        Return New HitSelectionObjectFactory
    End Function

End Class
