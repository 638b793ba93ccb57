''' <summary>
''' Leads through the wizard pages (forms of type T implementing <see cref="IWizard"/>): Next leaves
''' the current page and enters the following one, or finishes on the last page; Back returns to
''' the previous page.
''' </summary>
Public Class WizardController(Of T As Form)
    Implements IWizardController

    Public ReadOnly Property WizardForms As New List(Of IWizard) Implements IWizardController.WizardForms
    Public ReadOnly Property Index As Integer Implements IWizardController.Index
    Public Property Result As EWizardResult = EWizardResult.Canceled

    Public Event BeforeIndexChanged(sender As Object, e As EventArgs) Implements IWizardController.BeforeIndexChanged
    Public Event AfterIndexChanged(sender As Object, e As EventArgs) Implements IWizardController.AfterIndexChanged
    Public Event Finished(sender As Object, e As EventArgs) Implements IWizardController.Finished

    ''' <summary>Enters the first page.</summary>
    Public Sub Run() Implements IWizardController.Run
        _Index = 0
        Enter()
    End Sub

    Public Sub SetContinue() Implements IWizardController.SetContinue
        If _Index = WizardForms.Count - 1 Then
            RaiseEvent Finished(Me, EventArgs.Empty)
        Else
            Leave()
            _Index += 1
            Enter()
        End If
    End Sub

    Public Sub SetBack() Implements IWizardController.SetBack
        If _Index > 0 Then
            Leave()
            _Index -= 1
            Enter()
        End If
    End Sub

    Public Sub Cancel() Implements IWizardController.Cancel
        Result = EWizardResult.Canceled
    End Sub

    Private Sub Leave()
        WizardForms(_Index).BeforeIndexChanged(Me, EventArgs.Empty)
        RaiseEvent BeforeIndexChanged(Me, EventArgs.Empty)
    End Sub

    Private Sub Enter()
        WizardForms(_Index).AfterIndexChanged(Me, EventArgs.Empty)
        RaiseEvent AfterIndexChanged(Me, EventArgs.Empty)
    End Sub

End Class
