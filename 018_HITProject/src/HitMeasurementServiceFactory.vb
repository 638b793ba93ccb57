' Each CreateService call builds a new HitMeasurementService, which loads its units from settings.
Imports SellaVia.Common
Public Class HitMeasurementServiceFactory
    Implements IServiceFactory

    Public Function CreateService() As IService Implements IServiceFactory.CreateService
        Return New HitMeasurementService()
    End Function
End Class
