''' <summary>
''' Focuses the frmNose control that a validation message names, after switching frmInput's tab
''' control to index 1. The constructor keeps both forms and attaches to the validating controller
''' when one exists. ManagerValidating then forwards messages to SetFocus until Handled is true.
''' SetFocus sets Handled only for its three IDs.
''' </summary>
Public Class ValidatingManagerNose
    Inherits ValidatingManagerBase

#Region "Fields"

    Private _wInput As frmInput
    Private _wNose As frmNose

#End Region

#Region "Interface Implementation"

    Public Overrides Sub ManagerValidating(sender As Object, e As Contract.ManagerValidatingEventArgs)
        If Me.Handled Then Return
        Me.SetFocus(e.ValidatingMessage)
    End Sub

#End Region

#Region "Methods"

    Private Sub SetFocus(message As Contract.IValidatingMessage)
        Select Case message.ID
            ' The combo box for 20410 only receives focus. The two numeric fields also get
            ' SelectAll, so a new value replaces the old one.
            Case "20410"
                _wInput.TabControl1.SelectedIndex = 1
                _wNose.nhComboBox.Focus()

            Case "20420"
                _wInput.TabControl1.SelectedIndex = 1
                _wNose.ntNumEdit.Focus()
                _wNose.ntNumEdit.SelectAll()

            Case "20430"
                _wInput.TabControl1.SelectedIndex = 1
                _wNose.nbNumEdit.Focus()
                _wNose.nbNumEdit.SelectAll()
            Case Else
                Return
        End Select

        Me.Handled = True
    End Sub

#End Region

#Region "Constructor"

    Public Sub New(wInput As frmInput, wNose As frmNose)
        Me._wInput = wInput
        Me._wNose = wNose

        If Me.ValidatingController IsNot Nothing Then
            Me.ValidatingController.Attach(Me)
        End If

    End Sub

#End Region

End Class
