' Shares one dictionary among the model's components around geometry-case and design-code
' switches, through a single process-wide instance. The attached view controller reports property
' names. For four of these names, it disables that controller and walks the Geometry, Bearing and
' Loads component lists of the current HitPosition, handing each component the dictionary. The
' Before… names call getValues, and the matching after names call setValues.
' OnContainerLoadFinished must run before any notification, because it supplies the controller and
' attaches this view.
Imports FentaVan.Extensions
Imports HIT.Contract
Imports SellaVia.Common
Imports SellaVia.Measurement
Imports SellaVia.Services
Imports SellaVia.Data

Public Class MapController
    Implements IView, IDelayLoadService, IService
    ''' <summary>
    ''' Shared by all components and notifications, and emptied only by Clear, so entries left by a
    ''' Before… pass are still present for the following change pass.
    ''' </summary>
    Dim dictionary As IDictionary = New Dictionary(Of String, Object)
    Dim ViewController As IViewController

    ''' <summary>
    ''' The mutex makes first creation one caller at a time, so concurrent callers get the same
    ''' instance; the private constructor leaves GetInstance as the only way to obtain one.
    ''' </summary>
    Private Shared locMapController As MapController
    Private Shared locMutex As New Threading.Mutex
    Private Sub New()

    End Sub

    ''' <summary>
    ''' Creates the singleton lazily under the mutex; the Finally releases the mutex even if
    ''' construction throws.
    ''' </summary>
    Public Shared Function GetInstance() As MapController
        locMutex.WaitOne()
        Try
            If locMapController Is Nothing Then locMapController = New MapController
        Finally
            locMutex.ReleaseMutex()
        End Try
        Return locMapController
    End Function

    ''' <summary>
    ''' Any other name returns at once and leaves Enabled untouched. On the ViewController in this
    ''' document, Enabled False stops PropertyChanged forwarding and calculation starts during the
    ''' pass. The model must be a HitPosition or CType throws.
    ''' </summary>
    Public Sub ModelPropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements SellaVia.Common.IView.ModelPropertyChanged
        Select Case e.PropertyName
            Case "Geomentry.GeometryCase", "GeneralStatements.DesignCode", "Geomentry.BeforeGeometryCaseChanging", "GeneralStatements.BeforeDesignCodeChanging"
                ViewController.Enabled = False
            Case Else
                Exit Sub
        End Select
        If CType(ViewController.Model, HitPosition).Geometry.Components IsNot Nothing Then
            For Each value As IMap In CType(ViewController.Model, HitPosition).Geometry.Components
                fillDictionaryByObject(value, e)
            Next
        End If
        If CType(ViewController.Model, HitPosition).Bearing.Components IsNot Nothing Then
            For Each value As IMap In CType(ViewController.Model, HitPosition).Bearing.Components
                fillDictionaryByObject(value, e)
            Next
        End If
        If CType(ViewController.Model, HitPosition).Loads.Components IsNot Nothing Then
            For Each value As IMap In CType(ViewController.Model, HitPosition).Loads.Components
                fillDictionaryByObject(value, e)
            Next
        End If
        ' Set to True after the pass, whatever the value was before it.
        ViewController.Enabled = True
    End Sub
    ''' <summary>
    ''' Repeats the name test per component, so it also works when called directly; a null map or
    ''' another name does nothing. Example: "GeneralStatements.BeforeDesignCodeChanging" reaches
    ''' getValues, then "GeneralStatements.DesignCode" reaches setValues with the same dictionary.
    ''' </summary>
    Public Sub fillDictionaryByObject(ByRef map As IMap, ByRef e As System.ComponentModel.PropertyChangedEventArgs)
        If map Is Nothing Then Exit Sub
        Select Case e.PropertyName
            Case "Geomentry.GeometryCase", "GeneralStatements.DesignCode"
                map.setValues(dictionary, e)
            Case "Geomentry.BeforeGeometryCaseChanging", "GeneralStatements.BeforeDesignCodeChanging"
                map.getValues(dictionary, e)
            Case Else
                Exit Sub
        End Select
    End Sub

    Public ReadOnly Property Name As String Implements SellaVia.Common.IService.Name
        Get
            ' Returns the full namespace-qualified type name, unlike the short type names the
            ' other services in this document return.
            Return Me.GetType.FullName
        End Get
    End Property

    Public Sub OnContainerLoadFinished(container As System.IServiceProvider) Implements SellaVia.Services.IDelayLoadService.OnContainerLoadFinished
        ' The only place ViewController is assigned; Attach subscribes ModelPropertyChanged to its
        ' PropertyChanged event.
        ViewController = container.GetService(Of IViewController)
        ViewController.Attach(Me)
    End Sub

    Public Sub Clear()
        dictionary.Clear()
    End Sub

End Class

Public Class MapControllerFactory
    Implements IServiceFactory

    Public Function CreateService() As IService Implements IServiceFactory.CreateService
        ' Returns the shared singleton, so every factory call yields the same instance.
        Return MapController.GetInstance
    End Function
End Class
