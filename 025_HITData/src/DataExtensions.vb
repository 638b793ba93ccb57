' Builds Jet OLE DB connections to password-protected Access files and looks up which article and
' capacity files belong to a design code. qryDataBaseFiles runs the stored query qryDatabaseFiles
' on a connection the caller has already opened, and wraps the first result row in a
' qryDataBaseFilesResult.
Imports System.Runtime.CompilerServices
Imports System.Data
Imports JetOleDb
Imports HIT.Contract
Imports SellaVia.DataBase
Imports FentaVan.Extensions
Public Module DbExtensions

    <Extension()>
    Public Function CreateJetConnection(fileName As String) As OleDbConnection
        Dim connectionString As String = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0};Jet OLEDB:Database Password=<password>;", fileName)
        Return New OleDbConnection(connectionString)
    End Function


    ''' <summary>
    ''' Gets the associated database-files for a specific designcode.
    ''' </summary>
    ''' <param name="connection">A opened connection.</param>
    ''' <param name="designCode">The designcode name</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension>
    Public Function qryDataBaseFiles(connection As OleDbConnection, designCode As String) As qryDataBaseFilesResult
        GuardExtensions.ThrowIfNull(connection, "connection")

        ' A closed connection is rejected rather than opened here, so the caller stays responsible
        ' for opening and closing it.
        If connection.State <> System.Data.ConnectionState.Open Then
            Throw New ArgumentException("Connection not open.", "connection")
        End If

        Dim result As qryDataBaseFilesResult = Nothing

        Using cmd As New OleDbCommand("qryDatabaseFiles", connection)
        cmd.CommandType = CommandType.StoredProcedure

        ' OleDb binds stored-procedure parameters by position, so the name "@A" matters less than
        ' this being the only parameter added.
        Dim param As OleDbParameter = New OleDbParameter("@A", OleDbType.VarChar)
        param.Value = designCode
        cmd.Parameters.Add(param)

        Using da As New OleDbDataAdapter(cmd)
            Dim ds As New DataSet
            da.Fill(ds, "tblCapacityFiles")

            Dim tbl As DataTable = ds.Tables("tblCapacityFiles")
            ' Only the first row is used, and an empty result leaves the function returning
            ' Nothing. The Article value is trimmed but the Capacity value is not.
            If tbl.Rows.Count > 0 Then
                result = New qryDataBaseFilesResult With {
                    .ArticleFile = tbl.Rows(0).Item("Article").ToString.Trim(),
                    .DataFile = tbl.Rows(0).Item("Capacity").ToString()
               }


            End If
        End Using
        End Using
        Return result
    End Function

End Module

Public Class qryDataBaseFilesResult
    Public Property DataFile As String
    Public Property ArticleFile As String
End Class
