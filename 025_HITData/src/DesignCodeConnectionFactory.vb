' Maps design-code names to their Jet capacity database files and creates the matching design-code
' provider for each. The shared constructor runs once per application domain, reads the whole
' mapping from Data\HIT.mdb into a shared dictionary, and every instance reads from it afterwards.
' GetConnectionString returns Nothing for a code that is not in the map. GetConnection passes that
' case through as Nothing, and otherwise picks a DBDesignCode subclass by exact code name.
Imports SellaVia.DataBase
Imports JetOleDb
Imports System.IO
Imports HIT.Contract
Imports FentaVan.Extensions
Friend NotInheritable Class DesignCodeConnectionFactory
    ''' <summary>
    ''' Keyed by DesignCode, holding the Capacity file name relative to the Data folder. Add throws
    ''' on a duplicate DesignCode. An exception in the shared constructor becomes a
    ''' TypeInitializationException and leaves the whole type unusable.
    ''' </summary>
    Private Shared ReadOnly m_designCodeFiles As Dictionary(Of String, String) = New Dictionary(Of String, String)()

    Private ReadOnly m_serviceProvider As IServiceProvider

    Shared Sub New()
        Using connection As OleDbConnection = DbExtensions.CreateJetConnection(Path.Combine(ProgramProperties.DatabaseDirectory, "Data", "HIT.mdb"))
            connection.OpenIfNot()

            Dim command As OleDbCommand = connection.CreateCommand()
            command.CommandText = "SELECT tblDesignCode.DesignCode, tblDatabaseFiles.Capacity FROM tblDesignCode INNER JOIN tblDatabaseFiles ON tblDesignCode.ID=tblDatabaseFiles.DesignCodeID;"

            Using reader As OleDbDataReader = command.ExecuteReader()

                While reader.Read()
                    m_designCodeFiles.Add(reader.GetString(0), reader.GetString(1))
                End While
            End Using
        End Using
    End Sub

    Public Sub New(serviceProvider As IServiceProvider)
        Me.m_serviceProvider = serviceProvider
    End Sub

    Public Function GetConnectionString(designCode As String) As String
        ' The dictionary uses the default ordinal, case-sensitive comparer, so "bs hit2" is not
        ' found. A Nothing design code makes ContainsKey throw ArgumentNullException.
        If Not m_designCodeFiles.ContainsKey(designCode) Then
            Return Nothing
        End If

        Dim filename = Path.Combine(ProgramProperties.DatabaseDirectory, "Data", m_designCodeFiles(designCode))

        ' The builder quotes values where needed, so a path with special characters still yields a
        ' valid connection string.
        Dim oledbConBuilder As New OleDbConnectionStringBuilder()
        oledbConBuilder.Provider = "Microsoft.Jet.OLEDB.4.0"
        oledbConBuilder.DataSource = filename
        oledbConBuilder.Add("Jet OLEDB:Database Password", "<password>")

        Return oledbConBuilder.ConnectionString
    End Function

    Public Function GetConnection(designCode As String) As DBDesignCode
        Dim connectionString As String = GetConnectionString(designCode)

        If String.IsNullOrEmpty(connectionString) Then
            Return Nothing
        End If

        Dim provider As DBDesignCode

        ' Several names share a provider class. "CZ HIT2", "CZ EC2 HIT2" and "EC2 CZ HIT2" all
        ' create the CZ variant, and both SWE names create the SWE EC2 variant. Unlisted codes get
        ' the base DBDesignCode.
        Select Case designCode
            Case "DIN 1045-1 HIT2"
                provider = New DBDesignCode_HIT2X_DIN1045_1(m_serviceProvider, connectionString)
            Case "SIA 262 HIT2"
                provider = New DBDesignCode_HIT2X_SIA262(m_serviceProvider, connectionString)
            Case "BEL HIT2"
                provider = New DBDesignCode_HIT2X_BEL(m_serviceProvider, connectionString)
            Case "BS HIT2"
                provider = New DBDesignCode_HIT2X_BS(m_serviceProvider, connectionString)
            Case "CZ HIT2"
                provider = New DBDesignCode_HIT2X_CZ(m_serviceProvider, connectionString)
            Case "CZ EC2 HIT2"
                provider = New DBDesignCode_HIT2X_CZ(m_serviceProvider, connectionString)
            Case "EC2 CZ HIT2"
                provider = New DBDesignCode_HIT2X_CZ(m_serviceProvider, connectionString)
            Case "SWE HIT2"
                provider = New DBDesignCode_HIT2X_SWE_EC2(m_serviceProvider, connectionString)
            Case "SWE EC2 HIT2"
                provider = New DBDesignCode_HIT2X_SWE_EC2(m_serviceProvider, connectionString)
            Case "PL HIT2"
                provider = New DBDesignCode_HIT2X_PL(m_serviceProvider, connectionString)
            Case "NL HIT2"
                provider = New DBDesignCode_HIT2X_NL(m_serviceProvider, connectionString)
            Case "A HIT2"
                provider = New DBDesignCode_HIT2X_A(m_serviceProvider, connectionString)
            Case "ETA HIT2"
                provider = New DBDesignCode_HIT2X_ETA(m_serviceProvider, connectionString)
            Case "US HIT2"
                provider = New DBDesignCode_HIT2X_US(m_serviceProvider, connectionString)

            Case Else
                provider = New DBDesignCode(m_serviceProvider, connectionString)
        End Select

        ' This is set after construction and points at the same file as the connection string.
        provider.DataBaseFileName = Path.Combine(ProgramProperties.DatabaseDirectory, "Data", m_designCodeFiles(designCode))

        Return provider
    End Function
End Class
