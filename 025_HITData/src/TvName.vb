' Translates model property names into display names and variable indices read from the TVName
' table of the current database file. TVNameFactory hands out new instances to the service
' container. After the container loads, each instance attaches itself as a view and looks up the
' IHitDataBase service. Design-code or model changes call init, which reloads the table only when
' the database file name has changed and then raises PropertyChanged("Values"). getIndex and
' getName look up the NAME column and fall back to the given name when nothing matches.
Imports HIT.Contract
Imports SellaVia.Common
Imports SellaVia.DataBase
Imports SellaVia.Services
Imports FentaVan.Extensions
Imports System.Data

Public Class TVNameFactory
    Implements IServiceFactory

    Public Function CreateService() As IService Implements IServiceFactory.CreateService
        Return New TVName()
    End Function
End Class


Public Class TVName
    Implements ITVName
    Implements IView
    Implements IDelayLoadService
    Implements IDisposable

    Private ViewController As IViewController
    Private m_dataBase As IHitDataBase
    ''' <summary>
    ''' Nothing until init has loaded a table, so getIndex and getName throw NullReferenceException
    ''' before that.
    ''' </summary>
    Private table As DataTable

    ''' <summary>
    ''' Cache key for the loaded table. Because it starts empty, the first init with a real file
    ''' name always loads.
    ''' </summary>
    Private oldGetDataBaseFileName As String = String.Empty

    Public ReadOnly Property Name As String Implements IService.Name
        Get
            Return "TranslationVarNameService"
        End Get
    End Property

#Region "Dispose"
    Private m_disposedValue As Boolean ' So ermitteln Sie redundante Aufrufe "Dispose".

    ' Dieser Code wird von Visual Basic hinzugefügt, um das Dispose-Muster richtig zu implementieren.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ändern Sie diesen Code nicht. Fügen Sie den Bereinigungscode im Dispose(disposing As Boolean)-Überladung ein.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.m_disposedValue Then
            If disposing Then
                If Not ViewController Is Nothing Then
                    ViewController.Detach(Me)
                End If
                ViewController = Nothing

                m_dataBase = Nothing
            End If
        End If
        Me.m_disposedValue = True
    End Sub

#End Region

    Public Sub OnContainerLoadFinished(container As IServiceProvider) Implements IDelayLoadService.OnContainerLoadFinished
        ViewController = container.GetService(GetType(IViewController))
        ViewController.Attach(Me)


        m_dataBase = container.GetService(Of IHitDataBase)()
    End Sub

    Public Sub ModelPropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements IView.ModelPropertyChanged

        ' Unlike HitDataBase, this compares the full dotted name, so only these two exact names
        ' trigger a reload.
        Select Case e.PropertyName
            Case "GeneralStatements.DesignCode", "IModel"
                init()
        End Select


    End Sub

    Private Sub init()

        If Not oldGetDataBaseFileName.Equals(m_dataBase.GetDataBaseFileName()) Then
            Dim ds As DataSet = New DataBaseReader(m_dataBase.GetDataBaseFileName(), DataBaseTypes.MsAccess, DataBaseSecurityLevel.Level0, New UserInfo("Admin", "<password>")) _
                .readDataSet("SELECT * FROM TVName")

            ' The cached file name is updated only when a table came back, so a read that returns
            ' no table is retried on the next change.
            If ds.Tables.Count > 0 Then
                table = ds.Tables(0)

                oldGetDataBaseFileName = m_dataBase.GetDataBaseFileName()
                OnPropertyChanged("Values")
            End If
        End If

    End Sub

    Public Function getIndex(propertyName As String) As String Implements ITVName.getIndex
        ' A missing VARINDEX column yields an empty string, whereas getName returns the input name
        ' when its column is missing. In both methods, a name with no matching row comes back
        ' unchanged.
        If Not table.Columns.Contains("VARINDEX") Then
            Return String.Empty
        End If

        ' Single quotes are doubled for the filter syntax, so "a'b" becomes NAME = 'a''b'. Nothing
        ' is searched as an empty string, and only the first matching row is used.
        Dim rows() As DataRow = table.Select("NAME = '" & If(propertyName, String.Empty).Replace("'", "''") & "'")

        If rows.Length = 0 Then
            Return propertyName
        Else
            Return rows(0).Item("VARINDEX").ToString()
        End If
    End Function

    Public Function getName(propertyName As String) As String Implements ITVName.getName
        If Not table.Columns.Contains("VARNAME") Then
            Return propertyName
        End If

        Dim rows() As DataRow = table.Select("NAME = '" & If(propertyName, String.Empty).Replace("'", "''") & "'")

        If rows.Length = 0 Then
            Return propertyName
        Else
            Return rows(0).Item("VARNAME").ToString()
        End If

    End Function

#Region "INotifyPropertyChanged"
    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Raised by init only after a successful reload, under the property name "Values".
    ''' </summary>
    Protected Sub OnPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
#End Region

End Class
