' Routes model and service events into a validating kernel and keeps one message list and an
' overall status for listeners. OnContainerLoadFinished must run first: it creates the kernel
' factory and subscribes to calculation, checksum, selection and language events, and Dispose
' later undoes those subscriptions. Every trigger ends in a validation run under a process-wide
' mutex, where the kernel writes into this controller's list. Kernel change events only set a
' flag, so after a run the controller recomputes Status and raises MessageListChanged once.
' Message handling is passed on to attached managers through ManagerValidating.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports FentaVan.Extensions
Imports SellaVia.Common
Imports SellaVia.Services
Imports HIT.Contract

Public Class ValidatingController : Implements IValidatingController, IDelayLoadService, IDisposable

#Region "Fields"
    ''' <summary>
    ''' Shared by all instances, so validation runs of every controller are serialised; a Mutex is
    ''' owned per thread, so a nested call on the thread that holds it does not block.
    ''' </summary>
    Private Shared locMutex As New Threading.Mutex

    ''' <summary>
    ''' The single list handed to each kernel in SetValidatingKernel, so kernel writes land here and
    ''' MessageList returns this same object.
    ''' </summary>
    Private _MessageList As New List(Of IValidatingMessage)
    Private _Handled As Boolean = False
    Private _ValidatingKernel As IValidatingKernel = Nothing
    Private _ValidatingKernelFactory As ValidatingKernelFactory
    ''' <summary>
    ''' Set by the kernel's MessageListChanged during a run, so a run with several changes still
    ''' produces one notification.
    ''' </summary>
    Private _MessageListChanged As Boolean = False
    ''' <summary>
    ''' The worst status among current messages, recomputed only in OnMessageListChanged.
    ''' </summary>
    Private _Status As New Status
    ''' <summary>
    ''' Service-Provider
    ''' </summary>
    Private m_serviceContainer As ServiceContainer
    Private m_disposedValue As Boolean


    ''' <summary>
    ''' set true, if checksum events should be ignored
    ''' </summary>
    Private m_ignoreChecksumEvents As Boolean = False


#End Region


#Region "Events"
    Public Event MessageListChanged(ByVal sender As Object, ByVal e As MessageListEventArgs) Implements IValidatingController.MessageListChanged
    Public Event ManagerValidating(ByVal sender As Object, ByVal e As ManagerValidatingEventArgs) Implements IValidatingController.ManagerValidating
#End Region


#Region "Properties"
    Public ReadOnly Property Name As String Implements IService.Name
        Get
            ' Uses the runtime type, so a subclass reports its own name.
            Return Me.GetType().Name
        End Get
    End Property
    Public ReadOnly Property MessageList As List(Of IValidatingMessage) Implements IValidatingController.MessageList
        Get
            Return _MessageList
        End Get
    End Property
    Public Property Handled As Boolean Implements IValidatingController.Handled
        Get
            Return _Handled
        End Get
        Set(value As Boolean)
            _Handled = value
        End Set
    End Property
    Public ReadOnly Property Status As Contract.Status Implements IValidatingController.Status
        Get
            Return _Status
        End Get
    End Property
    Public ReadOnly Property ValidatingValues As SellaVia.Validating.IValidatingValues Implements IValidatingController.ValidatingValues
        Get
            ' Comes from the shared static store, so every controller instance returns the same
            ' object.
            Return ValidatingDataBaseAccess.ValidatingValues
        End Get
    End Property


    ''' <summary>
    ''' return true, if checksum changed events should be ignored
    ''' </summary>
    Public Property IgnoreChecksumEvents As Boolean Implements IValidatingController.IgnoreChecksumEvents
        Get
            Return m_ignoreChecksumEvents
        End Get
        Set(value As Boolean)
            m_ignoreChecksumEvents = value
        End Set
    End Property


#End Region


#Region "Constructors"

#End Region


#Region "Methods"
    ''' <summary>
    ''' Runs the application-defined tasks associated with freeing, releasing, or resetting unmanaged resources.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Releases unmanaged and - optionally - managed resources
    ''' </summary>
    ''' <param name="disposing">true to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only the first call with disposing True releases anything; the flag is set in every
        ' case, so any later call does nothing.
        If m_disposedValue = False AndAlso disposing Then
            ' Still Nothing if OnContainerLoadFinished never ran, in which case there is nothing
            ' to undo.
            If Not (Object.ReferenceEquals(m_serviceContainer, Nothing)) Then
                'ViewController
                Dim _viewController As IViewController = m_serviceContainer.GetService(Of IViewController)
                If Not (Object.ReferenceEquals(_viewController, Nothing)) Then
                    ' Mirrors the Attach in OnContainerLoadFinished.
                    _viewController.Detach(Me)
                    m_serviceContainer.RemoveService(Of IViewController)()

                End If

                'Calculation-Object
                Dim _calculation As ICalculation = m_serviceContainer.GetService(Of ICalculation)
                If Not (Object.ReferenceEquals(_calculation, Nothing)) Then
                    ' Removing the handlers stops these services from calling into a disposed
                    ' controller and from keeping it reachable through their events.
                    RemoveHandler _calculation.Calculated, AddressOf Calculation_IsCalculated
                    RemoveHandler _calculation.Cleared, AddressOf Calculation_CalculationCleared
                    m_serviceContainer.RemoveService(Of ICalculation)()

                End If

                'CheckSum
                Dim _checksumProvider As ICheckSumProvider = m_serviceContainer.GetService(Of ICheckSumProvider)
                If Not (Object.ReferenceEquals(_checksumProvider, Nothing)) Then
                    RemoveHandler _checksumProvider.CheckSumChanged, AddressOf OnCheckSumCalculated
                    m_serviceContainer.RemoveService(Of ICheckSumProvider)()

                End If

                'Selection
                Dim _selection As IHitSelection = m_serviceContainer.GetService(Of IHitSelection)
                If Not (Object.ReferenceEquals(_selection, Nothing)) Then
                    RemoveHandler _selection.ElementChanged, AddressOf OnSelectionChanged
                    m_serviceContainer.RemoveService(Of IHitSelection)()

                End If

                'Language
                Dim _language As ILanguageService = m_serviceContainer.GetService(Of ILanguageService)
                If Not (Object.ReferenceEquals(_language, Nothing)) Then
                    RemoveHandler _language.CultureChanged, AddressOf CultureChanged
                    m_serviceContainer.RemoveService(Of ILanguageService)()

                End If

                ' The current kernel and its MessageListChanged subscription are left as they are;
                ' only the factory reference is dropped.
                _ValidatingKernelFactory = Nothing

            End If
        End If

        m_disposedValue = True
    End Sub


#Region "IDelayLoadService"
    Public Sub OnContainerLoadFinished(container As System.IServiceProvider) Implements IDelayLoadService.OnContainerLoadFinished
        ' Records only the services this controller attached to or subscribed to, so Dispose knows
        ' exactly what to undo.
        m_serviceContainer = New ServiceContainer
        'ViewController
        Dim _viewcontroller As IViewController = container.GetService(Of IViewController)
        If Not (Object.ReferenceEquals(_viewcontroller, Nothing)) Then
            _viewcontroller.Attach(Me)
            m_serviceContainer.AddService(Of IViewController)(_viewcontroller)
        End If

        ''CalculationResult
        Dim _calculation As ICalculation = container.GetService(Of ICalculation)()
        If Not (Object.ReferenceEquals(_calculation, Nothing)) Then
            AddHandler _calculation.Calculated, AddressOf Calculation_IsCalculated
            AddHandler _calculation.Cleared, AddressOf Calculation_CalculationCleared
            m_serviceContainer.AddService(Of ICalculation)(_calculation)

        End If

        ''DataElementService
        Dim _dataElementService As IDataElementService = container.GetService(Of IDataElementService)()
        If Not (Object.ReferenceEquals(_dataElementService, Nothing)) Then
            ' Only stored; no handler is added, and Dispose does not remove it.
            m_serviceContainer.AddService(Of IDataElementService)(_dataElementService)
        End If

        ''CheckSumProvider
        Dim _checksumProvider As ICheckSumProvider = container.GetService(Of IHitDataBase)().CheckSumProvider
        If Not (Object.ReferenceEquals(_checksumProvider, Nothing)) Then
            AddHandler _checksumProvider.CheckSumChanged, AddressOf OnCheckSumCalculated
            m_serviceContainer.AddService(Of ICheckSumProvider)(_checksumProvider)
        End If

        ''selection
        Dim _selection As IHitSelection = container.GetService(Of IHitSelection)()
        If Not (Object.ReferenceEquals(_selection, Nothing)) Then
            AddHandler _selection.ElementChanged, AddressOf OnSelectionChanged
            m_serviceContainer.AddService(Of IHitSelection)(_selection)
        End If

        ' Built from the outer container; the kernel itself is only created on the first
        ' validation run.
        _ValidatingKernelFactory = New ValidatingKernelFactory(container)
        Dim _language As ILanguageService = container.GetService(Of ILanguageService)
        If _language IsNot Nothing Then
            AddHandler _language.CultureChanged, AddressOf CultureChanged
            m_serviceContainer.AddService(Of ILanguageService)(_language)
        End If


    End Sub

#End Region


    ''' <summary>
    ''' Validates the model.
    ''' </summary>
    Public Sub ModelPropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements IValidatingController.ModelPropertyChanged
        locMutex.WaitOne()
        Try
            ' Reset so that only kernel change events raised during this run count.
            _MessageListChanged = False
            ' "IModel" means the model was replaced, so the kernel is fetched again; this also
            ' happens on the first call. OnContainerLoadFinished must have run, or the factory is
            ' Nothing.
            If (e.PropertyName = "IModel") Or (_ValidatingKernel Is Nothing) Then
                SetValidatingKernel()
            End If
            ' The kernel decides what to check from the name, e.g. "Calculated" when
            ' Calculation_IsCalculated triggered the run.
            _ValidatingKernel.ToValidate(e.PropertyName)
            ' One notification with no specific message, however many kernel events fired.
            If _MessageListChanged Then OnMessageListChanged(Nothing, "changed")
        Finally
            ' Runs even if validation throws, so the shared mutex is never left held.
            locMutex.ReleaseMutex()
        End Try
    End Sub
    Public Sub Attach(ByVal manager As IValidatingManager) Implements IValidatingController.Attach
        ' Attaching the same manager twice adds its handler twice, and each Detach removes only
        ' one of them.
        AddHandler ManagerValidating, AddressOf manager.ManagerValidating
    End Sub
    Public Sub Detach(ByVal manager As IValidatingManager) Implements IValidatingController.Detach
        RemoveHandler ManagerValidating, AddressOf manager.ManagerValidating
    End Sub
    Public Sub MessageHandling(ByVal message As IValidatingMessage) Implements IValidatingController.MessageHandling
        OnMessageHandling(message)
    End Sub
    Public Function ValidateCuttingVariant(ByVal cuttingElementVariant As IList(Of HIT.Contract.ICuttingElement)) As Boolean Implements IValidatingController.ValidateCuttingVariant
        ' No kernel exists until the first validation run, so the variant is reported as not
        ' valid.
        If _ValidatingKernel Is Nothing Then
            Return False
        End If
        Return _ValidatingKernel.ValidateCuttingVariant(cuttingElementVariant)
    End Function
    Private Sub SetValidatingKernel()
        Dim _oldValidatingKernel As IValidatingKernel = _ValidatingKernel
        ' The factory may return the same instance, a different one, or Nothing.
        _ValidatingKernel = _ValidatingKernelFactory.GetValidatingKernel()
        ' When the instance is unchanged, nothing is rewired, which avoids a second subscription
        ' to the same event.
        If Not _oldValidatingKernel Is _ValidatingKernel Then
            If Not (_oldValidatingKernel Is Nothing) Then
                RemoveHandler _oldValidatingKernel.MessageListChanged, AddressOf ValidatingKernel_MessageListChanged
            End If
            If Not (_ValidatingKernel Is Nothing) Then
                AddHandler _ValidatingKernel.MessageListChanged, AddressOf ValidatingKernel_MessageListChanged
                ' Each new kernel works on the list this controller exposes, so listeners keep the
                ' same list object across kernel swaps.
                _ValidatingKernel.MessageList = Me._MessageList
            End If
        End If
    End Sub


    Private Sub ValidatingKernel_MessageListChanged(ByVal sender As Object, ByVal e As Contract.MessageListEventArgs)
        ' Only flags the change; the method that started the run raises the notification after the
        ' kernel finishes.
        _MessageListChanged = True
    End Sub
    Private Sub Calculation_CalculationCleared(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Calculation events are mapped to fixed property names so they go through the same locked
        ' validation path.
        ModelPropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("CalculationCleared"))
    End Sub
    Private Sub Calculation_IsCalculated(ByVal sender As Object, ByVal e As EventArgs)
        ModelPropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("Calculated"))
    End Sub
    Private Sub OnCheckSumCalculated(ByVal sender As Object, ByVal e As System.EventArgs)
        ' While the flag is set, checksum changes cause no validation, and those changes are not
        ' replayed later.
        If Me.IgnoreChecksumEvents Then
            Return
        End If

        ModelPropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("CheckSum"))
    End Sub
    Private Sub OnSelectionChanged(ByVal sender As Object, ByVal e As ElementChangedEventArg)
        ModelPropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("SelectionChanged"))
    End Sub

    Protected Sub OnMessageHandling(ByVal message As IValidatingMessage)
        ' Reset before raising so that managers can signal by setting Handled during the event.
        Me._Handled = False
        RaiseEvent ManagerValidating(Me, New ManagerValidatingEventArgs(message))
    End Sub
    Protected Sub OnMessageListChanged(ByVal message As IValidatingMessage, ByVal action As String)
        ' An empty list always gives OK.
        If _MessageList.Count = 0 Then
            _Status = Contract.Status.OK
        Else
            ' The status enum values are compared, so the highest value wins. The loop stops as
            ' soon as the running status is Critical; e.g. when message 0 is Critical, the loop
            ' exits at i = 1 without reading further.
            _Status = _MessageList(0).Status
            For i As Integer = 1 To _MessageList.Count - 1
                If _Status = Status.Critical Then Exit For
                If _Status < _MessageList(i).Status Then _Status = _MessageList(i).Status
            Next
        End If
        ' Raised after Status is updated, so handlers read the new value.
        RaiseEvent MessageListChanged(Me, New MessageListEventArgs(message, action))
    End Sub

    Private Sub CultureChanged(ByVal sender As Object, ByVal e As EventArgs)
        locMutex.WaitOne()
        Try
            ' The early Return still passes through Finally, so the mutex is released.
            If _ValidatingKernel Is Nothing Then Return
            _MessageListChanged = False
            ' Uses the "IModel" name but, unlike ModelPropertyChanged, keeps the current kernel
            ' instead of fetching a new one.
            _ValidatingKernel.ToValidate("IModel")
            If _MessageListChanged Then OnMessageListChanged(Nothing, "changed")
        Finally
            locMutex.ReleaseMutex()
        End Try
    End Sub

#End Region
End Class
