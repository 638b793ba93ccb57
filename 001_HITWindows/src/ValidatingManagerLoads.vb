''' <summary>
''' Brings the user to the load input named by a validation message. For every case it first shows
''' frmInput's LoadsTabPage, then focuses a field on frmLoads or a cell in its
''' ExtraLineLoadDataGridView. The constructor stores frmInput and the frmLoads passed as wBearing,
''' then attaches to the validating controller when one exists. ManagerValidating hands messages to
''' SetFocus only while Handled is false. SetFocus sets Handled for every recognised ID, including
''' those whose index token is missing or out of the expected range.
''' </summary>
Public Class ValidatingManagerLoads
    Inherits ValidatingManagerBase

#Region "Fields"

    Private _wInput As frmInput
    Private _wLoads As frmLoads

#End Region

#Region "Interface Implementation"

    Public Overrides Sub ManagerValidating(sender As Object, e As Contract.ManagerValidatingEventArgs)
        If Me.Handled Then Return
        Me.SetFocus(e.ValidatingMessage)
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Scalar load fields use one ID each. The load-train IDs from 30210 and the extra line-load
    ''' IDs from 30310 either map to a fixed field or read a row or field index from the token.
    ''' </summary>
    Private Sub SetFocus(message As Contract.IValidatingMessage)
        Select Case message.ID
            Case "30110"
                ' The tab is chosen by its page object rather than an index, so moving
                ' LoadsTabPage within the tab control keeps this working.
                _wInput.TabControl1.SelectedTab = _wInput.LoadsTabPage
                _wLoads.qNumEdit.Focus()
                _wLoads.qNumEdit.SelectAll()
            Case "30120"
                _wInput.TabControl1.SelectedTab = _wInput.LoadsTabPage
                _wLoads.mNumEdit.Focus()
                _wLoads.mNumEdit.SelectAll()
            Case "30130"
                _wInput.TabControl1.SelectedTab = _wInput.LoadsTabPage
                _wLoads.gSlabNumEdit.Focus()
                _wLoads.gSlabNumEdit.SelectAll()
            Case "30140"
                _wInput.TabControl1.SelectedTab = _wInput.LoadsTabPage
                _wLoads.qSlabComboBox.Focus()
                ' SelectAll on the combo box selects its editable text, so the user can retype the
                ' value.
                _wLoads.qSlabComboBox.SelectAll()
            Case "30150"
                _wInput.TabControl1.SelectedTab = _wInput.LoadsTabPage
                _wLoads.s0NumEdit.Focus()
                _wLoads.s0NumEdit.SelectAll()
            Case "30160"
                _wInput.TabControl1.SelectedTab = _wInput.LoadsTabPage
                _wLoads.gBalNumEdit.Focus()
                _wLoads.gBalNumEdit.SelectAll()
            Case "30170"
                _wInput.TabControl1.SelectedTab = _wInput.LoadsTabPage
                _wLoads.mRNumEdit.Focus()
                _wLoads.mRNumEdit.SelectAll()
            Case "30180"
                _wInput.TabControl1.SelectedTab = _wInput.LoadsTabPage
                _wLoads.gCoverNumEdit.Focus()
                _wLoads.gCoverNumEdit.SelectAll()
            Case "30210"
                _wInput.TabControl1.SelectedTab = _wInput.LoadsTabPage
                _wLoads.qLoadTrainNumEdit.Focus()
                _wLoads.qLoadTrainNumEdit.SelectAll()
            Case "30220"
                _wInput.TabControl1.SelectedTab = _wInput.LoadsTabPage
                _wLoads.aLoadTrainNumEdit.Focus()
                _wLoads.aLoadTrainNumEdit.SelectAll()
            Case "30230"
                _wInput.TabControl1.SelectedTab = _wInput.LoadsTabPage
                _wLoads.lLoadTrainNumEdit.Focus()
                _wLoads.lLoadTrainNumEdit.SelectAll()
            ' One ID covers two load-train fields. The token index picks which one: 0 gives
            ' aLoadTrainNumEdit and 1 gives lLoadTrainNumEdit. Any other index only shows the tab,
            ' yet the message still counts as handled.
            Case "30231"
                _wInput.TabControl1.SelectedTab = _wInput.LoadsTabPage
                If TypeOf message.Token Is Contract.IValidatingMessageIndexToken Then
                    Dim index As Integer = CType(message.Token, Contract.IValidatingMessageIndexToken).Index
                    Select Case index
                        Case 0
                            _wLoads.aLoadTrainNumEdit.Focus()
                            _wLoads.aLoadTrainNumEdit.SelectAll()
                        Case 1
                            _wLoads.lLoadTrainNumEdit.Focus()
                            _wLoads.lLoadTrainNumEdit.SelectAll()
                    End Select
                End If
            ' The token index is the grid row, and each ID fixes the column. With Index 2, ID
            ' 30310 selects cell (1, 2), 30320 selects (2, 2), 30330 selects (3, 2) and 30340
            ' selects (4, 2). The row must exist, or the grid indexer throws.
            Case "30310"
                _wInput.TabControl1.SelectedTab = _wInput.LoadsTabPage
                If TypeOf message.Token Is Contract.IValidatingMessageIndexToken Then
                    Dim index As Integer = CType(message.Token, Contract.IValidatingMessageIndexToken).Index
                    _wLoads.ExtraLineLoadDataGridView.Focus()
                    _wLoads.ExtraLineLoadDataGridView.CurrentCell = _wLoads.ExtraLineLoadDataGridView(1, index)
                End If

            Case "30320"
                _wInput.TabControl1.SelectedTab = _wInput.LoadsTabPage
                If TypeOf message.Token Is Contract.IValidatingMessageIndexToken Then
                    Dim index As Integer = CType(message.Token, Contract.IValidatingMessageIndexToken).Index
                    _wLoads.ExtraLineLoadDataGridView.Focus()
                    _wLoads.ExtraLineLoadDataGridView.CurrentCell = _wLoads.ExtraLineLoadDataGridView(2, index)
                End If
            Case "30330"
                _wInput.TabControl1.SelectedTab = _wInput.LoadsTabPage
                If TypeOf message.Token Is Contract.IValidatingMessageIndexToken Then
                    Dim index As Integer = CType(message.Token, Contract.IValidatingMessageIndexToken).Index
                    _wLoads.ExtraLineLoadDataGridView.Focus()
                    _wLoads.ExtraLineLoadDataGridView.CurrentCell = _wLoads.ExtraLineLoadDataGridView(3, index)
                End If

            Case "30340"
                _wInput.TabControl1.SelectedTab = _wInput.LoadsTabPage
                If TypeOf message.Token Is Contract.IValidatingMessageIndexToken Then
                    Dim index As Integer = CType(message.Token, Contract.IValidatingMessageIndexToken).Index
                    _wLoads.ExtraLineLoadDataGridView.Focus()
                    _wLoads.ExtraLineLoadDataGridView.CurrentCell = _wLoads.ExtraLineLoadDataGridView(4, index)
                End If

            ' The last two IDs use columns 0 and 5, the outer columns around those taken by 30310
            ' to 30340.
            Case "30341"
                _wInput.TabControl1.SelectedTab = _wInput.LoadsTabPage
                If TypeOf message.Token Is Contract.IValidatingMessageIndexToken Then
                    Dim index As Integer = CType(message.Token, Contract.IValidatingMessageIndexToken).Index
                    _wLoads.ExtraLineLoadDataGridView.Focus()
                    _wLoads.ExtraLineLoadDataGridView.CurrentCell = _wLoads.ExtraLineLoadDataGridView(0, index)
                End If

            Case "30342"
                _wInput.TabControl1.SelectedTab = _wInput.LoadsTabPage
                If TypeOf message.Token Is Contract.IValidatingMessageIndexToken Then
                    Dim index As Integer = CType(message.Token, Contract.IValidatingMessageIndexToken).Index
                    _wLoads.ExtraLineLoadDataGridView.Focus()
                    _wLoads.ExtraLineLoadDataGridView.CurrentCell = _wLoads.ExtraLineLoadDataGridView(5, index)
                End If

            ' Leaving here keeps Handled false for IDs this manager does not know.
            Case Else
                Return
        End Select

        Me.Handled = True
    End Sub

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Attach runs only after both forms are stored, and is skipped when no validating controller
    ''' is available.
    ''' </summary>
    Public Sub New(wInput As frmInput, wBearing As frmLoads)
        Me._wInput = wInput
        Me._wLoads = wBearing

        If Me.ValidatingController IsNot Nothing Then
            Me.ValidatingController.Attach(Me)
        End If
    End Sub

#End Region

End Class
