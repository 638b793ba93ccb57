' Hands out a new MovexService on each CreateService call through the common service factory
' interface.
Imports SellaVia.Common

Public Class MovexServiceFactory
    Implements IServiceFactory

    Public Function CreateService() As SellaVia.Common.IService Implements IServiceFactory.CreateService
        Return New MovexService()
    End Function
End Class
