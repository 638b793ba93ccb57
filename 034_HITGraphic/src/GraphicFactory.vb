' Returns a new GraphicService on every CreateService call, through the IServiceFactory interface.
Imports SellaVia.Common

Public Class GraphicFactory
	Implements IServiceFactory

    Public Function CreateService() As IService Implements IServiceFactory.CreateService
        Return New GraphicService()
    End Function
End Class
