Imports System.Reflection
Imports FentaVan.Extensions
Imports HIT.Contract
Imports HIT.Project
Imports SellaVia.Common
Imports SellaVia.FEM
Imports SellaVia.Services

''' <summary>
''' The calculation service (ICalculation). Start takes the view controller's position, builds
''' its FEM model with the generator whose FemGenerationAttribute names the position's geometry
''' case and design code, solves it, and runs the element selection when one is registered.
''' A position without a generator (Case1: designed from its loads) gets an empty FEM model.
''' Start runs on the caller's thread: IsBusy is True only while it runs, so a caller waiting on
''' IsBusy after Start finds the results ready.
''' </summary>
Public Class FemCalculation
    Implements ICalculation, IDelayLoadService

    Public Event Started As EventHandler Implements ICalculation.Started
    Public Event Calculated As EventHandler Implements ICalculation.Calculated
    Public Event Cleared As EventHandler Implements ICalculation.Cleared
    Public Event ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Implements ICalculation.ProgressChanged

    ''' <summary>Nothing calculated: not OK, no FEM flag set.</summary>
    Private Shared ReadOnly s_notCalculated As ICalculationStatus = New CalculationStatus(False, False, False)

    Private m_serviceContainer As IServiceProvider
    Private m_isBusy As Boolean
    Private m_cancel As Boolean
    Private m_status As ICalculationStatus = s_notCalculated
    ''' <summary>Progress texts of the solver received so far, and the number it sends in all.</summary>
    Private m_infoCount, m_infoTotal As Integer

    Public ReadOnly Property Name As String Implements IService.Name
        Get
            Return Me.GetType().Name
        End Get
    End Property

    Public ReadOnly Property IsBusy As Boolean Implements ICalculation.IsBusy
        Get
            Return m_isBusy
        End Get
    End Property

    Public ReadOnly Property Status As ICalculationStatus Implements ICalculation.Status
        Get
            Return m_status
        End Get
    End Property

    Public Sub OnContainerLoadFinished(container As IServiceProvider) Implements IDelayLoadService.OnContainerLoadFinished
        m_serviceContainer = container
    End Sub

    ''' <summary>Raises Started, calculates and raises Calculated; a cancelled run ends in Clear.</summary>
    Public Sub Start() Implements ICalculation.Start
        m_isBusy = True
        m_cancel = False
        m_status = s_notCalculated
        Dim done As Boolean
        Try
            RaiseEvent Started(Me, EventArgs.Empty)
            done = Calculate()
        Finally
            m_isBusy = False
        End Try
        If done Then
            RaiseEvent Calculated(Me, EventArgs.Empty)
        Else
            Clear()
        End If
    End Sub

    ''' <summary>Stops a running calculation at its next step.</summary>
    Public Sub Cancel() Implements ICalculation.Cancel
        m_cancel = True
    End Sub

    ''' <summary>Empties the FEM model and the selection.</summary>
    Public Sub Clear() Implements ICalculation.Clear
        HitFemModeling.GetInstance().Clear()
        Dim selection = m_serviceContainer.GetService(Of IHitSelection)()
        If selection IsNot Nothing Then selection.Clear()
        m_status = s_notCalculated
        RaiseEvent Cleared(Me, EventArgs.Empty)
    End Sub

    ''' <summary>False when cancelled.</summary>
    Private Function Calculate() As Boolean
        Dim position = DirectCast(m_serviceContainer.GetService(Of IViewController)().Model, HitPosition)
        Dim fem As FiniteElemente = FiniteElemente.GetInstance()
        Dim generator As IFemGeneration = CreateGenerator(position)
        If generator Is Nothing Then
            HitFemModeling.GetInstance().Clear()
        Else
            generator.Init()
            generator.NetGen()
            generator.BearGen()
            generator.LoadGen()
            generator.CombiGen()
            If m_cancel Then Return False

            ' The solver reports the degrees of freedom, the stiffness matrix, solution and
            ' reactions per load case, the extremes per bearing and of the deflection, the end.
            m_infoCount = 0
            m_infoTotal = 4 + 2 * fem.maxLF + FemBearingList.GetInstance().Bearing.Count
            AddHandler fem.ProgressInfo, AddressOf Fem_ProgressInfo
            Try
                fem.Calculation()
            Finally
                RemoveHandler fem.ProgressInfo, AddressOf Fem_ProgressInfo
            End Try
        End If
        If m_cancel Then Return False

        Dim selection = m_serviceContainer.GetService(Of IHitSelection)()
        If selection IsNot Nothing Then selection.Start()
        m_status = New CalculationStatus(selection Is Nothing OrElse selection.Status.OK, fem.IsSystemUnstable, fem.HasNoLoadsResulting)
        Return True
    End Function

    ''' <summary>The generator class tagged with the position's geometry case and design code, or Nothing.</summary>
    Private Function CreateGenerator(position As HitPosition) As IFemGeneration
        Dim generatorType = (From t In GetType(FemGeneration).Assembly.GetTypes()
                             From a In t.GetCustomAttributes(Of FemGenerationAttribute)(False)
                             Where a.GeometryCase = position.Geometry.GeometryCase AndAlso
                                   a.DesignCodes.Split(","c).Any(Function(c) c.Trim() = position.GeneralStatements.DesignCode)
                             Select t).FirstOrDefault()
        If generatorType Is Nothing Then Return Nothing
        Return DirectCast(Activator.CreateInstance(generatorType, m_serviceContainer), IFemGeneration)
    End Function

    Private Sub Fem_ProgressInfo(sender As Object, e As ProcessInfoEventArgs)
        m_infoCount += 1
        RaiseEvent ProgressChanged(Me, New ProgressChangedEventArgs(System.Math.Min(100.0, 100.0 * m_infoCount / m_infoTotal)))
    End Sub

    ''' <summary>OK when the selection found its elements on a stable system that carries loads.</summary>
    Private Class CalculationStatus
        Implements ICalculationStatus

        Public Sub New(selectionOK As Boolean, systemUnstable As Boolean, noLoadsResulting As Boolean)
            IsSystemUnstable = systemUnstable
            HasNoLoadsResulting = noLoadsResulting
            OK = selectionOK AndAlso Not systemUnstable AndAlso Not noLoadsResulting
        End Sub

        Public ReadOnly Property OK As Boolean Implements ICalculationStatus.OK
        Public ReadOnly Property IsSystemUnstable As Boolean Implements ICalculationStatus.IsSystemUnstable
        Public ReadOnly Property HasNoLoadsResulting As Boolean Implements ICalculationStatus.HasNoLoadsResulting
    End Class

End Class

Public Class FemCalculationFactory
    Implements IServiceFactory

    Public Function CreateService() As IService Implements IServiceFactory.CreateService
        Return New FemCalculation()
    End Function
End Class
