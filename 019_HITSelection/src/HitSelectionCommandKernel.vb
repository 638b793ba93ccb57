' Runs as a composite selection command. It attaches itself as a view to the controller from the
' service container. Each time the model or its design code changes, it rebuilds its list of
' concrete commands from the factory. On execute it hands its laying-section list to each command
' before running that command. The command list stays Nothing until one of the watched property
' changes arrives, and until then execute does nothing.
Imports FentaVan.Extensions
Imports HIT.Project
Imports Hit.Contract

Public Class HitSelectionCommandKernel
    Implements SellaVia.Common.IView, IHitSelectionCommand

    Private Shared locMutex As New Threading.Mutex
    Private Shared locHitSelectionCommandKernel As HitSelectionCommandKernel
    Private _ViewController As SellaVia.Common.IViewController

    Public Sub New(ByVal serviceContainer As IServiceProvider)
        m_serviceContainer = serviceContainer.ThrowIfNull("serviceContainer")
        _ViewController = serviceContainer.GetService(Of SellaVia.Common.IViewController)()
        ' Without a registered view controller the kernel is never attached, so FillCommands is
        ' never triggered and execute stays a no-op.
        If Not _ViewController Is Nothing Then
            _ViewController.Attach(Me)

        End If
    End Sub



    ''' <summary>
    ''' Verlegemeter die überprüft werden sollen. Mögliche Auflager je
    ''' Verlegemeter da gesammelt.
    ''' </summary>
    ''' <value>List of LayingSectionList .</value>
    ''' <returns>List of LayingSectionList.</returns>
    ''' <remarks></remarks>
    Private _List As List(Of ILayingSection)
    <Hit.ComponentModelAttributes.CategoryAttribute(ComponentModelAttributes.HitCategories.Selection)>
    Public Property LayingSectionList As List(Of ILayingSection) Implements ISelectionStore.LayingSectionList
        Get
            Return Me._List
        End Get
        Set(value As List(Of ILayingSection))
            Me._List = value
        End Set
    End Property

    Private _CommandList As CloneList(Of IHitSelectionCommand)
    Private ReadOnly m_serviceContainer As IServiceProvider

    Sub execute() Implements IHitSelectionCommand.execute

        If Not Me._CommandList Is Nothing Then

            ' Every command receives the same list reference and runs in list order, so changes an
            ' earlier command makes to the sections are visible to later ones.
            For i As Integer = 0 To Me._CommandList.Count - 1
                Me._CommandList(i).LayingSectionList = Me._List
                Me._CommandList(i).execute()
            Next
        End If
    End Sub
    Public Sub ModelPropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements SellaVia.Common.IView.ModelPropertyChanged
        ' Only these three property names rebuild the commands; other changes keep the current
        ' list.
        Select Case e.PropertyName
            Case "IModel"
                FillCommands()
            Case "DesignCode"
                FillCommands()
            Case "GeneralStatements.DesignCode"
                FillCommands()

        End Select
    End Sub

    Private Sub FillCommands()
        ' The controller's model must be a HitPosition; CType throws for any other model type.
        Dim locPosition = CType(Me._ViewController.Model, HitPosition)
        Me._CommandList = HITSelectionCommandsFactory.FillList(locPosition.GeneralStatements.DesignCode,
                         locPosition.Geometry.GeometryCase, m_serviceContainer)
    End Sub
End Class
