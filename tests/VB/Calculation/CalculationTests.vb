Imports System.ComponentModel.Design
Imports System.Xml
Imports HIT.Contract
Imports HIT.Project
Imports HIT.Services
Imports Moq
Imports SellaVia.Common
Imports SellaVia.FEM

Namespace FEM

    ''' <summary>
    ''' 033's calculation service as the programs register it: built by 007's handler from the
    ''' Services line of the programs' App.config, with the view controller (and a selection)
    ''' beside it in the container.
    ''' </summary>
    <Collection("FEM")>
    Public Class CalculationTests

        ''' <summary>
        ''' This is a Services section with one entry that gives the id, contract type, assembly and
        ''' implementation type for the calculation.
        ''' </summary>
        Private Const ServicesSection As String =
            "<Services><service id='Calculation' type='HIT.Contract.ICalculation, HIT.Contract' assembly='HITFEM' implementationType='HIT.FEM.FemCalculationFactory' /></Services>"

        ''' <summary>
        ''' Each call builds a fresh container, so each test gets its own service. The
        ''' ViewController carries the position as Model. The selection is registered only when
        ''' given, so a run without one can be tested.
        ''' </summary>
        Friend Shared Function CalculationOf(position As HitPosition, Optional selection As IHitSelection = Nothing) As ICalculation
            Dim section As New XmlDocument()
            section.LoadXml(ServicesSection)
            Dim container = DirectCast(New ServiceContainerConfigHandler().Create(Nothing, Nothing, section.DocumentElement), IServiceContainer)
            container.AddService(GetType(IViewController), New ViewController() With {.Model = position})
            If selection IsNot Nothing Then container.AddService(GetType(IHitSelection), selection)
            Return DirectCast(container.GetService(GetType(ICalculation)), ICalculation)
        End Function

        ''' <summary>
        ''' Status.OK returns the given value. Moq's default loose behaviour accepts Start and
        ''' Clear, so the tests can verify them afterwards.
        ''' </summary>
        Private Shared Function SelectionWithStatus(ok As Boolean) As Mock(Of IHitSelection)
            Dim status As New Mock(Of ISelectionStatus)()
            status.SetupGet(Function(s) s.OK).Returns(ok)
            Dim selection As New Mock(Of IHitSelection)()
            selection.SetupGet(Function(s) s.Status).Returns(status.Object)
            Return selection
        End Function

        <Fact>
        Public Sub StartSolvesTheCase2PositionAndRaisesCalculated()
            Dim calculation = CalculationOf(ProjectFileTests.NewPosition("C1"))
            Dim events As New List(Of String)
            Dim progress As New List(Of Double)
            ' Recording IsBusy inside the handlers pins the state: busy while Started runs, not
            ' busy when Calculated runs.
            AddHandler calculation.Started, Sub() events.Add("Started busy=" & calculation.IsBusy)
            AddHandler calculation.Calculated, Sub() events.Add("Calculated busy=" & calculation.IsBusy)
            AddHandler calculation.ProgressChanged, Sub(s, e) progress.Add(e.Procent)

            calculation.Start()

            Assert.Equal({"Started busy=True", "Calculated busy=False"}, events)
            Assert.False(calculation.IsBusy)
            Assert.True(calculation.Status.OK)
            ' The last progress report must be 100.
            Assert.Equal(100.0, progress.Last())
            ' FiniteElemente is a shared instance, so the solved model is read from it after
            ' Start.
            Dim fem = FiniteElemente.GetInstance()
            Assert.True(fem.nK > 0)
            Assert.NotEmpty(fem.ConditionOfEquilibrium)
            ' Every load case sum must be positive and matched by its reaction to 6 decimal
            ' places.
            For Each sum In fem.ConditionOfEquilibrium
                Assert.True(sum.Action > 0)
                Assert.Equal(sum.Action, sum.Reaction, 6)
            Next
        End Sub

        ''' <summary>Case1 has no FEM generator: the model is emptied, the selection runs and its status decides OK.</summary>
        <Fact>
        Public Sub PositionWithoutGeneratorGetsNoFemModelAndTheSelectionDecidesTheStatus()
            ' Solving another position first fills the shared FEM model, so the nK = 0 check below
            ' proves the model was emptied rather than never filled.
            CalculationOf(ProjectFileTests.NewPosition("C2")).Start()
            Dim position = ProjectFileTests.NewPosition("C3")
            position.Geometry.GeometryCase = "Case1_1"
            Dim selection = SelectionWithStatus(False)
            Dim calculation = CalculationOf(position, selection.Object)
            Dim calculated As Boolean
            AddHandler calculation.Calculated, Sub() calculated = True

            calculation.Start()

            Assert.True(calculated)
            Assert.Equal(0, FiniteElemente.GetInstance().nK)
            ' The selection runs exactly once, and its False status becomes the calculation
            ' status. Neither the unstable flag nor the no-loads flag is set.
            selection.Verify(Sub(s) s.Start(), Times.Once())
            Assert.False(calculation.Status.OK)
            Assert.False(calculation.Status.IsSystemUnstable)
            Assert.False(calculation.Status.HasNoLoadsResulting)
        End Sub

        <Fact>
        Public Sub ClearEmptiesModelAndSelectionAndRaisesCleared()
            Dim selection = SelectionWithStatus(True)
            Dim calculation = CalculationOf(ProjectFileTests.NewPosition("C4"), selection.Object)
            ' A successful run comes first, so Clear has a filled model and an OK status to reset.
            calculation.Start()
            Assert.True(calculation.Status.OK)
            Dim cleared As Boolean
            AddHandler calculation.Cleared, Sub() cleared = True

            calculation.Clear()

            Assert.True(cleared)
            Assert.False(calculation.Status.OK)
            Assert.Equal(0, FiniteElemente.GetInstance().nK)
            selection.Verify(Sub(s) s.Clear(), Times.Once())
        End Sub

        ''' <summary>A cancel while the solver runs (from a handler, as 001 does on closing) ends the run in Cleared, not Calculated.</summary>
        <Fact>
        Public Sub CancelledRunEndsClearedWithoutSelection()
            Dim selection = SelectionWithStatus(True)
            Dim calculation = CalculationOf(ProjectFileTests.NewPosition("C5"), selection.Object)
            Dim events As New List(Of String)
            ' Cancel is called from the first progress report, inside the running solver.
            AddHandler calculation.ProgressChanged, Sub() calculation.Cancel()
            AddHandler calculation.Calculated, Sub() events.Add("Calculated")
            AddHandler calculation.Cleared, Sub() events.Add("Cleared busy=" & calculation.IsBusy)

            calculation.Start()

            ' Only Cleared is raised, after IsBusy has dropped back, and the selection never
            ' starts.
            Assert.Equal({"Cleared busy=False"}, events)
            Assert.False(calculation.Status.OK)
            selection.Verify(Sub(s) s.Start(), Times.Never())
        End Sub

    End Class

End Namespace
