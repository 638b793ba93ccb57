' Holds the current HitPosition model and rebroadcasts its property changes to attached views, but
' only while Enabled is True. After container load it follows the data store's selection. A newly
' selected structure position is cloned and becomes the model, and it starts a calculation when
' enabled. In standard mode, each finished calculation attaches a new user to the model. Views
' subscribe through Attach and Detach. OnContainerLoadFinished must run before selection handling,
' Clear or Dispose, because AppData is set only there.
Imports FentaVan.Extensions
Imports SellaVia.Common
Imports HIT.Contract
Imports HIT.Services
Imports SellaVia.UserInfo
Imports SellaVia.Data
Imports SellaVia.Services

<Serializable()> _
Public Class ViewController
    Implements Runtime.Serialization.ISerializable, IViewController, IDataSelectedElementHandling, IDataElementService, IDelayLoadService, IDisposable

    ''' <summary>
    ''' Carries this controller's own notifications and every forwarded model notification, with the
    ''' model as sender for the latter.
    ''' </summary>
    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements SellaVia.Common.IModel.PropertyChanged
    Public Event WorkPlaceChanged(sender As Object, e As System.EventArgs) Implements SellaVia.Common.IWorkPlace.WorkPlaceChanged
    Private m_disposedValue As Boolean

#Region "Private instances for this class"
    ''' <summary>
    ''' There is an instance only for this case, because the
    ''' propertychanged event was not raised on the parent level.
    ''' It seems we use the recent (childs) instance and the event
    ''' infrastructure have to use the parent instance
    ''' </summary>
    ''' <remarks></remarks>
    Private locPosition As New HitPosition
    Private AppData As HitData
    Private _Calculation As ICalculation = Nothing
    Private _PlusService As IPlusService = Nothing
    Private _WorkPlace As String = String.Empty
    ''' <summary>
    ''' Creates the user attached to the model after each calculation.
    ''' </summary>
    Private m_UserFactory As New UserFactory
#End Region

#Region "Properties"
    Private mModel As IModel = Nothing
    ''' <summary>
    ''' Moves the handler from the old model to the new one, so only the current model is forwarded.
    ''' Assigning the same instance does nothing, and assigning Nothing unhooks without notifying
    ''' views.
    ''' </summary>
    Public Property Model As IModel Implements IViewController.Model
        Get
            Return mModel
        End Get
        Set(value As IModel)
            If Not Object.ReferenceEquals(mModel, value) Then
                If Not mModel Is Nothing Then
                    RemoveHandler mModel.PropertyChanged, AddressOf ModelPropertyChanged
                End If
                mModel = value
                If Not mModel Is Nothing Then
                    AddHandler mModel.PropertyChanged, AddressOf ModelPropertyChanged
                    OnPropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("IModel"))
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Starts False, so nothing reaches views and no calculation starts until a caller enables it;
    ''' OnPropertyChanged and both calculation starts check it.
    ''' </summary>
    Private mEnabled As Boolean = False
    Public Property Enabled As Boolean Implements IController.Enabled
        Get
            Return mEnabled
        End Get
        Set(value As Boolean)
            mEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' Name of this service object
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Name As String Implements SellaVia.Common.IService.Name
        Get
            Return Me.GetType.Name
        End Get
    End Property

    ''' <summary>
    ''' The current workplace of the program
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property WorkPlace As String Implements SellaVia.Common.IWorkPlace.WorkPlace
        Get
            Return _WorkPlace
        End Get
        Set(value As String)
            ' Raises the event on every assignment, even when the value is unchanged.
            _WorkPlace = value
            OnWorkPlaceChanged()
        End Set
    End Property

    ''' <summary>
    ''' The root node of the data structure
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property Root As StructureData Implements IDataElementService.Root
        Get
            ' Nothing until OnContainerLoadFinished fetches the data singleton.
            Return AppData
        End Get
    End Property
#End Region

#Region "Constructor - Dispose"
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Constructor for serialization. Used in clone process... 
    ''' </summary>
    ''' <param name="info"></param>
    ''' <param name="context"></param>
    ''' <remarks></remarks>
    Protected Sub New(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Undoes the subscriptions of OnContainerLoadFinished using the same entry-assembly test. It
    ''' then drops the shared container, so StaticServiceLocator reverts to the singleton registry.
    ''' The flag is set even when disposing is False.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not m_disposedValue Then
            If disposing Then
                RemoveHandler AppData.SelectedElementChanged, AddressOf DataSelectedElementChanged
                If _Calculation IsNot Nothing AndAlso Reflection.Assembly.GetEntryAssembly IsNot Nothing Then
                    RemoveHandler _Calculation.Calculated, AddressOf CalculationService_Calculated
                    _Calculation = Nothing
                End If
                _PlusService = Nothing

                StaticServiceLocator.ServiceProvider = Nothing
            End If
        End If
        m_disposedValue = True
    End Sub
#End Region

    ''' <summary>
    ''' Implementation of the ISerializable interface to get the proper object data
    ''' (used for cloning)
    ''' </summary>
    ''' <param name="info"></param>
    ''' <param name="context"></param>
    ''' <remarks></remarks>
    Sub GetObjectData(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext) Implements Runtime.Serialization.ISerializable.GetObjectData
    End Sub

    ''' <summary>
    ''' Views subscribe to this controller, not to the model, so replacing the model needs no
    ''' re-attaching. Detach must receive the same view to remove its handler.
    ''' </summary>
    Public Sub Attach(view As IView) Implements IController.Attach
        AddHandler PropertyChanged, AddressOf view.ModelPropertyChanged
    End Sub

    Public Sub Detach(view As IView) Implements IController.Detach
        RemoveHandler PropertyChanged, AddressOf view.ModelPropertyChanged
    End Sub

    ''' <summary>
    ''' Reissues "IModel" so views reload the current model without it being replaced; suppressed
    ''' while disabled.
    ''' </summary>
    Public Sub Refresh() Implements IViewController.Refresh
        OnPropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("IModel"))
    End Sub

    ''' <summary>
    ''' Passes the model's sender through, so views receive the model, not this controller, as
    ''' sender.
    ''' </summary>
    Public Sub ModelPropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        OnPropertyChanged(sender, e)
    End Sub

    Public Sub DataSelectedElementChanged(sender As Object, e As EventArgs) Implements IDataSelectedElementHandling.DataSelectedElementChanged
        ' Only StructurePosition selections act, and any other selection leaves the model as it
        ' is. The service is fetched lazily from ApplicationServices. The loop pumps Windows Forms
        ' messages until a running calculation ends, so the model is swapped only afterwards.
        If TypeOf (AppData.SelectedElement) Is StructurePosition Then
            ' The selection has changed - so use the calculation service to update the instance
            If _Calculation Is Nothing Then _Calculation = CType(ApplicationServices.GetInstance.GetService(GetType(ICalculation)), ICalculation)
            While _Calculation.IsBusy
                System.Windows.Forms.Application.DoEvents()
            End While

            ' The model is a clone, not the stored element; the clone must be a HitPosition or
            ' CType throws.
            locPosition = CType(AppData.SelectedElement.Clone, HitPosition)
            Me.Model = locPosition

            ' The same clone is also stored in StructureComponent.SpecificationForNewPosition.
            StructureComponent.SpecificationForNewPosition = locPosition
            If mEnabled = True Then _Calculation.Start()
        End If
    End Sub

    ''' <summary>
    ''' Perform actions before changing the selected element within the datastructure
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub DataSelectedElementChanging(sender As Object, e As EventArgs) Implements IDataSelectedElementHandling.DataSelectedElementChanging
    End Sub

    ''' <summary>
    ''' Fetches the calculation service lazily from ApplicationServices; nothing starts while
    ''' disabled or when no service is found.
    ''' </summary>
    Public Sub StartCalculation()
        If _Calculation Is Nothing Then _Calculation = CType(ApplicationServices.GetInstance.GetService(GetType(ICalculation)), ICalculation)
        If mEnabled = True AndAlso _Calculation IsNot Nothing Then _Calculation.Start()
    End Sub

    ''' <summary>
    ''' Resets to a new position with Text "1" and marks the data unchanged. Views get "IModel" from
    ''' the model swap and then "Clear", both only while enabled.
    ''' </summary>
    Public Sub Clear() Implements IController.Clear
        Dim locNewPosition As New HitPosition
        locNewPosition.Text = "1"
        AppData.Changed = False
        Model = locNewPosition
        OnPropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("Clear"))
    End Sub

    ''' <summary>
    ''' Maybe look at the DataAccessService
    ''' </summary>
    ''' <param name="container"></param>
    ''' <remarks></remarks>
    Public Sub OnContainerLoadFinished(container As System.IServiceProvider) Implements IDelayLoadService.OnContainerLoadFinished
        ' Set first, so StaticServiceLocator lookups made by anything reached from here use this
        ' container.
        StaticServiceLocator.ServiceProvider = container
        AppData = HitData.GetInstance

        ' The key check registers the HIT converter only once, even if loading repeats.
        If Not AppData.FileConverterList.ContainsKey("HIT") Then AppData.FileConverterList.Add("HIT", New HitFileXmlConverter(container))
        ' Installs the initial position and hooks its notifications before a selection change can
        ' replace it.
        Me.Model = locPosition

        AddHandler AppData.SelectedElementChanged, AddressOf DataSelectedElementChanged

        _Calculation = CType(container.GetService(GetType(ICalculation)), ICalculation)
        ' GetEntryAssembly is Nothing when no managed entry point exists, as under some hosts; the
        ' Calculated handler is then skipped, and Dispose applies the same test.
        If _Calculation IsNot Nothing AndAlso Reflection.Assembly.GetEntryAssembly IsNot Nothing Then
            AddHandler _Calculation.Calculated, AddressOf CalculationService_Calculated
        End If

        _PlusService = CType(container.GetService(GetType(IPlusService)), IPlusService)
    End Sub

    ''' <summary>
    ''' Raise the PropertyChanged event for the parent, if the child raised it...
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub OnPropertyChanged(ByVal sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        If mEnabled = True Then RaiseEvent PropertyChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Raise the workplacechanged event 
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub OnWorkPlaceChanged()
        RaiseEvent WorkPlaceChanged(Me, System.EventArgs.Empty)
    End Sub

    Private Sub CalculationService_Calculated(sender As Object, e As EventArgs)
        Dim Pos As StructurePosition = CType(Me.Model, StructurePosition)
        ' Acts only in standard program mode; Or evaluates both sides, so the mode is read even
        ' when Pos is Nothing. The model must be a StructurePosition or the cast throws.
        If Pos Is Nothing Or Not ProgramProperties.ProgramMode = EProgramMode.Standard Then Exit Sub

        ' Each calculation attaches a freshly created user; HasPlusTools keeps its default when no
        ' plus service was found.
        Pos.User = m_UserFactory.CreateNewUser
        If _PlusService IsNot Nothing Then
            Pos.User.HasPlusTools = _PlusService.Enabled
        End If

    End Sub

End Class

Public Class ViewControllerFactory
    Implements IServiceFactory

    Public Function CreateService() As IService Implements IServiceFactory.CreateService
        ' Each call builds a new instance, which gets its services and data only through
        ' OnContainerLoadFinished.
        Return New ViewController
    End Function
End Class
