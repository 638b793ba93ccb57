''' <summary>
''' Sends focus to the matching field on the first page of frmInput's tab control for the three
''' general-input message IDs it knows. It attaches itself to the validating controller on
''' construction when a controller exists. It then ignores messages once Handled is set, and sets
''' Handled only for IDs it recognises.
''' </summary>
Public Class ValidatingManagerGeneralInput
    Inherits ValidatingManagerBase

#Region "Fields"

    Private _wInput As frmInput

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
            ' The page at index 0 is shown before Focus because a control on a hidden tab page
            ' does not take focus. SelectAll lets the user type over the rejected value.
            Case "10110"
                _wInput.TabControl1.SelectedIndex = 0
                _wInput.CountNumEdit.Focus()
                _wInput.CountNumEdit.SelectAll()
            Case "20240"
                _wInput.TabControl1.SelectedIndex = 0
                _wInput.CvzNumEditNL.Focus()
                _wInput.CvzNumEditNL.SelectAll()
            Case "20250"
                _wInput.TabControl1.SelectedIndex = 0
                _wInput.CmNumEditNL.Focus()
                _wInput.CmNumEditNL.SelectAll()
            Case Else
                Return
        End Select

        Me.Handled = True
    End Sub

#End Region

#Region "Constructor"

    Public Sub New(wInput As frmInput)
        Me._wInput = wInput

        If Me.ValidatingController IsNot Nothing Then
            Me.ValidatingController.Attach(Me)
        End If

    End Sub

#End Region

End Class
