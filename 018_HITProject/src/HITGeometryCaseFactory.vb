' Creates a new HITGeometryCase service on every CreateService call.
Imports SellaVia.Common

Public Class HITGeometryCaseFactory
    Implements IServiceFactory


    Public Function CreateService() As IService Implements IServiceFactory.CreateService
        Return New HITGeometryCase
    End Function

End Class
