' Service factory whose CreateService builds a new HitDataBase on every call, returned as
' IService.
Imports SellaVia.Common
Public Class DataBaseFactory

    Implements IServiceFactory

    Public Function CreateService() As IService Implements IServiceFactory.CreateService

        Dim o As New Data.HitDataBase
        Return o

    End Function
End Class
