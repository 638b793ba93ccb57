''' <summary>
''' Moves keyboard focus to the bearing input that a validation message points at, after switching
''' frmInput's tab control to the bearing page taken from frmBearing. The constructor stores both
''' forms and then attaches the manager to the validating controller, but only when one exists.
''' After that, each ManagerValidating call passes the message to SetFocus unless Handled is already
''' set. SetFocus chooses a grid and cell from the message ID, and for row-specific IDs also from an
''' index token. It sets Handled for every ID it recognises.
''' </summary>
Public Class ValidatingManagerBearing
    Inherits ValidatingManagerBase

#Region "Fields"

    Private _wInput As frmInput
    Private _wBearing As frmBearing

#End Region

#Region "Interface Implementation"

    Public Overrides Sub ManagerValidating(sender As Object, e As Contract.ManagerValidatingEventArgs)
        If Me.Handled Then Return
        Me.SetFocus(e.ValidatingMessage)
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Unrecognised IDs fall through to Case Else and return before Handled is set. Each listed ID
    ''' sets Handled, even when no cell could be picked.
    ''' </summary>
    Private Sub SetFocus(message As Contract.IValidatingMessage)
        Select Case message.ID
            ' These two IDs only bring the bearing page forward and focus nothing on it.
            Case "20300", "20310"
                _wInput.TabControl1.SelectedTab = _wBearing.BearingTabPage

            Case "20320"
                _wInput.TabControl1.SelectedTab = _wBearing.BearingTabPage
                _wBearing.XBearingDataGridView.Focus()
                ' The grid indexer takes column first, then row, so (0, 0) is the top-left cell of
                ' the X grid.
                _wBearing.XBearingDataGridView.CurrentCell = _wBearing.XBearingDataGridView(0, 0)

            Case "20321"
                _wInput.TabControl1.SelectedTab = _wBearing.BearingTabPage
                _wBearing.YBearingDataGridView.Focus()
                _wBearing.YBearingDataGridView.CurrentCell = _wBearing.YBearingDataGridView(0, 0)

            Case "20330"
                _wInput.TabControl1.SelectedTab = _wBearing.BearingTabPage
                ' The row comes from the token. A token Index of 3 makes column 2, row 3 the
                ' current cell. Without an index token only the tab changes. The index must name
                ' an existing row, or the indexer throws.
                If TypeOf message.Token Is Contract.IValidatingMessageIndexToken Then
                    Dim index As Integer = CType(message.Token, Contract.IValidatingMessageIndexToken).Index
                    _wBearing.XBearingDataGridView.Focus()
                    _wBearing.XBearingDataGridView.CurrentCell = _wBearing.XBearingDataGridView(2, index)
                End If

            Case "20331"
                _wInput.TabControl1.SelectedTab = _wBearing.BearingTabPage
                If TypeOf message.Token Is Contract.IValidatingMessageIndexToken Then
                    Dim index As Integer = CType(message.Token, Contract.IValidatingMessageIndexToken).Index
                    _wBearing.YBearingDataGridView.Focus()
                    _wBearing.YBearingDataGridView.CurrentCell = _wBearing.YBearingDataGridView(2, index)
                End If

            Case "20340"
                _wInput.TabControl1.SelectedTab = _wBearing.BearingTabPage
                _wBearing.YBearingDataGridView.Focus()
                ' This ID targets column 1 of the first Y row rather than column 0.
                _wBearing.YBearingDataGridView.CurrentCell = _wBearing.YBearingDataGridView(1, 0)
            Case Else
                Return
        End Select

        Me.Handled = True
    End Sub

#End Region

#Region "Constructor"

    Public Sub New(wInput As frmInput, wBearing As frmBearing)
        Me._wInput = wInput
        Me._wBearing = wBearing

        If Me.ValidatingController IsNot Nothing Then
            Me.ValidatingController.Attach(Me)
        End If

    End Sub

#End Region

End Class
