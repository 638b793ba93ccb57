' Holds the shared validating-values store, opened from HitValidating.mdb in the Data folder under
' the database directory.
Imports System.IO
Imports SellaVia.Validating
Imports HIT.Contract

Public Class ValidatingDataBaseAccess

#Region "Fields"
    Public Shared ValidatingValues As IValidatingValues = New ValidatingValuesMDB(Path.Combine(ProgramProperties.DatabaseDirectory, "Data", "HitValidating.mdb"), "")
#End Region

End Class
