''' <summary>
''' Focuses the frmHhitInput control that a validation message refers to, after switching frmInput's
''' tab control to index 1. Construction stores both forms and attaches to the validating controller
''' when one is present. Each later ManagerValidating call is passed to SetFocus until Handled
''' becomes true, which happens only for the listed IDs.
''' </summary>
Public Class ValidatingManagerHhitInput
    Inherits ValidatingManagerBase

#Region "Fields"

    Private _wInput As frmInput
    Private _wHhitInput As frmHhitInput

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
            ' The combo box gets focus without SelectAll. The paired IDs below each land on a
            ' single numeric field, with its text selected.
            Case "20110"
                _wInput.TabControl1.SelectedIndex = 1
                _wHhitInput.hHitComboBox.Focus()
            Case "20120", "20121"
                _wInput.TabControl1.SelectedIndex = 1
                _wHhitInput.hNumEdit.Focus()
                _wHhitInput.hNumEdit.SelectAll()
            Case "20130", "20131"
                _wInput.TabControl1.SelectedIndex = 1
                _wHhitInput.vNumEdit.Focus()
                _wHhitInput.vNumEdit.SelectAll()
            Case Else
                Return
        End Select

        Me.Handled = True
    End Sub

#End Region

#Region "Constructor"

    Public Sub New(wInput As frmInput, wHhitInput As frmHhitInput)
        Me._wInput = wInput
        Me._wHhitInput = wHhitInput

        If Me.ValidatingController IsNot Nothing Then
            Me.ValidatingController.Attach(Me)
        End If

    End Sub

#End Region

End Class
