' Database service derived from BaseService, where GetHitDataBase returns whatever instance
' ServiceEngine has registered for IHitDataBase.
Imports SellaVia.Common
Imports HIT.Contract
Imports SellaVia.DataBase
Imports FentaVan.Extensions
Imports SellaVia.Services
Public Class HitDataBase
    Inherits BaseService
    Implements IHitDataBase

    Public Sub New()

    End Sub

#Region "Static Methods"

    Public Shared Function GetHitDataBase() As IHitDataBase
        Return ServiceEngine.GetService(Of IHitDataBase)()
    End Function

#End Region

End Class
