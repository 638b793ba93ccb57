Imports System.Data
Imports JetOleDb

Namespace DataBase

    ''' <summary>The kind of database file a reader opens. Every kind is an Access file opened through Jet 4.0.</summary>
    Public Enum DataBaseTypes
        Access
        MsAccess
        ACCESS_MDB
        ElementsAccess
    End Enum

    ''' <summary>How the file is secured: Level0 opens as the default user, the others as the user of the UserInfo.</summary>
    Public Enum DataBaseSecurityLevel
        Level0
        admin
        SECURED
    End Enum

    ''' <summary>The user name and database password a reader opens the file with.</summary>
    Public Class UserInfo
        Public ReadOnly Property UserName As String
        Public ReadOnly Property Password As String

        Public Sub New(userName As String, password As String)
            Me.UserName = userName
            Me.Password = password
        End Sub
    End Class

    ''' <summary>
    ''' Reads query results from an Access file. The connection is opened for each read and closed after it, unless
    ''' KeepOpen is set; then it stays open until the reader is disposed. A failed read returns Nothing (readDataTable)
    ''' or an empty DataSet (readDataSet), unless ThrowException is set.
    ''' </summary>
    Public Class DataBaseReader
        Implements IDisposable

        Private ReadOnly m_connection As OleDbConnection

        Public Property KeepOpen As Boolean
        Public Property ThrowException As Boolean

        Public Sub New(fileName As String, type As DataBaseTypes, Optional securityLevel As DataBaseSecurityLevel = DataBaseSecurityLevel.Level0, Optional userInfo As UserInfo = Nothing)
            Dim builder As New OleDbConnectionStringBuilder()
            builder.Provider = "Microsoft.Jet.OLEDB.4.0"
            builder.DataSource = fileName
            If userInfo IsNot Nothing Then
                If securityLevel <> DataBaseSecurityLevel.Level0 Then builder.Add("User ID", userInfo.UserName)
                builder.Add("Jet OLEDB:Database Password", userInfo.Password)
            End If
            m_connection = New OleDbConnection(builder.ConnectionString)
        End Sub

        Public Function readDataTable(sql As String, tableName As String) As DataTable
            Dim ds = Read(sql, tableName)
            Return If(ds.Tables.Contains(tableName), ds.Tables(tableName), Nothing)
        End Function

        Public Function readDataSet(sql As String) As DataSet
            Return Read(sql, "Table")
        End Function

        Private Function Read(sql As String, tableName As String) As DataSet
            Dim ds As New DataSet()
            Try
                If m_connection.State <> ConnectionState.Open Then m_connection.Open()
                Using adapter As New OleDbDataAdapter(New OleDbCommand(sql, m_connection))
                    adapter.Fill(ds, tableName)
                End Using
            Catch ex As Exception When Not ThrowException
                Console.Error.WriteLine(ex.Message)
                ds = New DataSet()
            Finally
                If Not KeepOpen Then m_connection.Close()
            End Try
            Return ds
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            m_connection.Dispose()
        End Sub
    End Class

End Namespace
