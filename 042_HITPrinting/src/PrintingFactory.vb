''' <summary>
''' A service factory whose CreateService returns a new Printing instance on every call.
''' </summary>
Public Class PrintingFactory
    Implements SellaVia.Common.IServiceFactory

    Public Function CreateService() As SellaVia.Common.IService Implements SellaVia.Common.IServiceFactory.CreateService
        Return New Printing
    End Function
End Class
