' Fills the results of the current HitPosition from the selection service whenever a calculation
' finishes or the selected element changes, and empties them when the calculation is cleared. Run
' wires this up: it attaches as a view, subscribes to the calculation and selection events, and
' caches the model. Dispose removes the same subscriptions. Each service is looked up anew through
' StaticServiceLocator, and a missing service is skipped. The cached Pos follows model swaps
' through the "IModel" notification.
Imports HIT.Contract
Imports SellaVia.Common

Public Class ResultController
    Implements IResultController, IDisposable, IView
    Private m_isDisposed As Boolean
    ''' <summary>
    ''' Nothing until Run or an "IModel" notification finds a HitPosition; every handler returns
    ''' early while it is Nothing.
    ''' </summary>
    Private Pos As HitPosition

    <Obsolete("StaticServiceLocator-Workaround")>
    Public Sub New()

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Unsubscribes from whatever instances the locator returns now, so this matches Run only while
    ''' the locator hands out the same services. The flag is set even when disposing is False, so
    ''' later calls do nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not m_isDisposed Then
            If disposing Then
                Dim locSelection As IHitSelection = StaticServiceLocator.GetService(Of IHitSelection)()
                If Not Object.ReferenceEquals(locSelection, Nothing) Then
                    RemoveHandler locSelection.ElementChanged, AddressOf HitSelection_ElementChanged
                End If
                Dim locCalculation As ICalculation = StaticServiceLocator.GetService(Of ICalculation)()
                If Not Object.ReferenceEquals(locCalculation, Nothing) Then
                    RemoveHandler locCalculation.Cleared, AddressOf Calculation_Cleared
                    RemoveHandler locCalculation.Calculated, AddressOf Calculation_IsCalculated
                End If
                Dim locViewController As IViewController = StaticServiceLocator.GetService(Of IViewController)()
                If Not Object.ReferenceEquals(locViewController, Nothing) Then
                    locViewController.Detach(Me)
                End If
            End If
        End If
        m_isDisposed = True
    End Sub

    ''' <summary>
    ''' The view controller raises "IModel" when its model is replaced, on Refresh and on Clear,
    ''' which keeps Pos pointing at the live model.
    ''' </summary>
    Public Sub ModelPropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements IView.ModelPropertyChanged
        'Update results if new IModel comes
        Select Case e.PropertyName
            Case "IModel"
                Pos = GetPosition()
        End Select
    End Sub

    ''' <summary>
    ''' Each call adds another set of handlers, so it pairs with one Dispose. Pos is read last, so
    ''' results have a target even when no "IModel" notification arrives.
    ''' </summary>
    Public Sub Run() Implements IResultController.Run
        Dim locViewController As IViewController = StaticServiceLocator.GetService(Of IViewController)()
        If Not Object.ReferenceEquals(locViewController, Nothing) Then
            locViewController.Attach(Me)
        End If
        Dim locCalculation As ICalculation = StaticServiceLocator.GetService(Of ICalculation)()
        If Not Object.ReferenceEquals(locCalculation, Nothing) Then
            AddHandler locCalculation.Cleared, AddressOf Calculation_Cleared
            AddHandler locCalculation.Calculated, AddressOf Calculation_IsCalculated
        End If
        Dim locSelection As IHitSelection = StaticServiceLocator.GetService(Of IHitSelection)()
        If Not Object.ReferenceEquals(locSelection, Nothing) Then
            AddHandler locSelection.ElementChanged, AddressOf HitSelection_ElementChanged
        End If
        Pos = GetPosition()
    End Sub

    ''' <summary>
    ''' Empties the results but still records the validation state, so a validation error remains
    ''' visible after a clear.
    ''' </summary>
    Private Sub Calculation_Cleared(sender As Object, e As EventArgs)
        If Pos Is Nothing Then Exit Sub
        Pos.Results.Clear()
        Dim locValidationService = StaticServiceLocator.GetService(Of IValidatingController)()
        If locValidationService IsNot Nothing Then
            ' True only when the status is CheckError; any other status gives False, as does a
            ' missing validation service.
            Pos.Results.IsValidationError = locValidationService.Status = Status.CheckError
        Else
            Pos.Results.IsValidationError = False
        End If
    End Sub
    Private Sub Calculation_IsCalculated(sender As Object, e As EventArgs)
        RefeshPositionList()
    End Sub

    Private Sub HitSelection_ElementChanged(sender As Object, e As ElementChangedEventArg)
        RefeshPositionList()
    End Sub
    ''' <summary>
    ''' Rebuilds the results from scratch; clearing first keeps repeated events from appending
    ''' duplicates. It returns with empty results when no selection service or laying list exists.
    ''' </summary>
    Private Sub RefeshPositionList()
        If Pos Is Nothing Then Exit Sub
        Pos.Results.Clear()
        Dim locSelection As IHitSelection = StaticServiceLocator.GetService(Of IHitSelection)()
        If locSelection Is Nothing Then Exit Sub
        If locSelection.LayingSelectionList Is Nothing Then Exit Sub

        For posID = 0 To locSelection.PosElementList.Count - 1
            ' Stores clones, so later changes to the selection's elements leave the stored results
            ' unchanged. Each element must implement ICloneable and its clone must be an
            ' IHitSumElements, or a cast throws.
            Pos.Results.PosElementList.Add(CType(CType(locSelection.PosElementList(posID), ICloneable).Clone, IHitSumElements))
        Next

        For i = 0 To locSelection.LayingSelectionList.Count - 1
            ' Nothing entries are skipped, so the result list can be shorter than the source:
            ' three entries with one Nothing give two sections.
            If locSelection.LayingSelectionList(i) IsNot Nothing Then
                Pos.Results.LayingSectionList.Add(locSelection.LayingSelectionList(i).getAsSimple)
            End If
        Next

        Dim locValidationService As IValidatingController = StaticServiceLocator.GetService(Of IValidatingController)()
        If locValidationService IsNot Nothing Then
            Pos.Results.IsValidationError = locValidationService.Status = Status.CheckError
        Else
            Pos.Results.IsValidationError = False
        End If
    End Sub
    ''' <summary>
    ''' TryCast yields Nothing instead of throwing when the model is not a HitPosition.
    ''' </summary>
    Private Function GetPosition() As HitPosition
        Dim vctr As IViewController = StaticServiceLocator.GetService(Of IViewController)()
        If Not Object.ReferenceEquals(vctr, Nothing) Then
            Return TryCast(vctr.Model, HitPosition)
        Else
            Return Nothing
        End If
    End Function

End Class
