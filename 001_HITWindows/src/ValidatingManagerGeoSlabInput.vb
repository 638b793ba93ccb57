''' <summary>
''' Puts focus on the slab geometry field named by a validation message, after showing the second
''' page (index 1) of frmInput's tab control. The constructor stores frmInput and the
''' frmGeoSlabInput passed as wHhitInput, then attaches to the validating controller if there is
''' one. ManagerValidating forwards each message to SetFocus until Handled is set. SetFocus marks a
''' message handled only when its ID is one of the listed cases. Several IDs come in pairs that lead
''' to the same field.
''' </summary>
Public Class ValidatingManagerGeoSlabInput
    Inherits ValidatingManagerBase

#Region "Fields"

    Private _wInput As frmInput
    Private _wGeoSlabInput As frmGeoSlabInput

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
            ' Each case selects tab index 1 first, since focus cannot land on a control whose page
            ' is hidden.
            Case "20140"
                _wInput.TabControl1.SelectedIndex = 1
                _wGeoSlabInput.CountNumEdit.Focus()
                _wGeoSlabInput.CountNumEdit.SelectAll()
            Case "20150"
                _wInput.TabControl1.SelectedIndex = 1
                ' The same width message serves two layouts. If B12Panel is visible the user is
                ' editing B12NumEdit, otherwise BNumEdit, so focus follows whichever field is on
                ' screen.
                If _wGeoSlabInput.B12Panel.Visible = True Then
                    _wGeoSlabInput.B12NumEdit.Focus()
                    _wGeoSlabInput.B12NumEdit.SelectAll()
                Else
                    _wGeoSlabInput.BNumEdit.Focus()
                    _wGeoSlabInput.BNumEdit.SelectAll()
                End If
            Case "20160"
                _wInput.TabControl1.SelectedIndex = 1
                _wGeoSlabInput.LNumEdit.Focus()
                _wGeoSlabInput.LNumEdit.SelectAll()
            Case "20170"
                _wInput.TabControl1.SelectedIndex = 1
                _wGeoSlabInput.txNumEdit.Focus()
                _wGeoSlabInput.txNumEdit.SelectAll()
            Case "20180"
                _wInput.TabControl1.SelectedIndex = 1
                _wGeoSlabInput.tyNumEdit.Focus()
                _wGeoSlabInput.tyNumEdit.SelectAll()
            ' Both IDs of a pair, such as 20190 and 20191, point at LkNumEdit. The same holds for
            ' the pairs below.
            Case "20190", "20191"
                _wInput.TabControl1.SelectedIndex = 1
                _wGeoSlabInput.LkNumEdit.Focus()
                _wGeoSlabInput.LkNumEdit.SelectAll()
            Case "20200", "20201"
                _wInput.TabControl1.SelectedIndex = 1
                _wGeoSlabInput.LkxNumEdit.Focus()
                _wGeoSlabInput.LkxNumEdit.SelectAll()
            Case "20210", "20211"
                _wInput.TabControl1.SelectedIndex = 1
                _wGeoSlabInput.LkyNumEdit.Focus()
                _wGeoSlabInput.LkyNumEdit.SelectAll()
            Case "20220", "20221"
                _wInput.TabControl1.SelectedIndex = 1
                _wGeoSlabInput.LstNumEdit.Focus()
                _wGeoSlabInput.LstNumEdit.SelectAll()
            Case "20230"
                _wInput.TabControl1.SelectedIndex = 1
                ' The combo box is only focused. No text is selected, unlike the numeric fields.
                _wGeoSlabInput.nomCComboBox.Focus()
            Case Else
                Return
        End Select

        Me.Handled = True
    End Sub

#End Region

#Region "Constructor"

    ''' <summary>
    ''' The fields are set before Attach, so the forms are in place for any message that arrives
    ''' once the manager is attached.
    ''' </summary>
    Public Sub New(wInput As frmInput, wHhitInput As frmGeoSlabInput)
        Me._wInput = wInput
        Me._wGeoSlabInput = wHhitInput

        If Me.ValidatingController IsNot Nothing Then
            Me.ValidatingController.Attach(Me)
        End If

    End Sub

#End Region

End Class
