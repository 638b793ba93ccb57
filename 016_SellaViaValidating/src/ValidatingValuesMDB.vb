Imports System.Data
Imports System.Linq
Imports JetOleDb

''' <summary>
''' The ranges of HitValidating.mdb: tblValidating holds Min and Max per PropertyName, Code (tblCode.CodeID) and
''' Case (tblCase.CaseID). The file is read once, when the object is created.
''' </summary>
Public Class ValidatingValuesMDB
    Implements IValidatingValues

    ''' <summary>
    ''' Holds all three tables for the object's lifetime, so GetRange queries memory only.
    ''' </summary>
    Private ReadOnly m_data As New DBValidatingDataSet()

    Public Sub New(fileName As String, password As String)
        ' The Jet OLE DB 4.0 provider opens a password-protected .mdb file.
        Using connection As New OleDbConnection($"Provider=Microsoft.Jet.OLEDB.4.0;Data Source={fileName};Jet OLEDB:Database Password={password};")
            For Each table As DataTable In New DataTable() {m_data.tblCase, m_data.tblCode, m_data.tblValidating}
                ' The adapter opens the closed connection for each fill and closes it again
                ' afterwards.
                Using adapter As New OleDbDataAdapter($"SELECT * FROM {table.TableName}", connection)
                    adapter.Fill(table)
                End Using
            Next
        End Using
    End Sub

    Public Sub GetRange(Of T)(propertyName As String, designCode As String, geometryCase As String, ByRef min As T, ByRef max As T) Implements IValidatingValues.GetRange
        ' The Code and Case ids are resolved to their text, and the text is matched against
        ' designCode and geometryCase. When several rows match, only the first is used.
        Dim range = (From v In m_data.tblValidating
                     Join c In m_data.tblCode On v.Code Equals c.CodeID
                     Join g In m_data.tblCase On v._Case Equals g.CaseID
                     Where v.PropertyName = propertyName AndAlso c.Code = designCode AndAlso g._Case = geometryCase
                     Select v).FirstOrDefault()
        If range Is Nothing Then Return
        ' Convert.ChangeType turns the stored value into T. For example, with T as Integer a
        ' stored 2.5 becomes 2, because the conversion rounds to the even neighbour.
        min = CType(Convert.ChangeType(range.Min, GetType(T)), T)
        max = CType(Convert.ChangeType(range.Max, GetType(T)), T)
    End Sub
End Class
