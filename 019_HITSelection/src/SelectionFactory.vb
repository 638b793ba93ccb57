' Hands callers a new HitSelection, typed as an IService, on every call.
Imports SellaVia.Common

Public Class SelectionFactory
    Implements IServiceFactory

    Public Function CreateService() As IService Implements IServiceFactory.CreateService
        Return New HitSelection
    End Function

End Class
