' Moves the keyboard focus to the partial-safety-factor field that a validation message refers to.
' When the validating controller raises a message that is not yet Handled, SetFocus maps the
' message ID to a control. It switches the input form's tab control to the safety-factor page,
' focuses the control, selects its contents and sets Handled. Both forms are passed to the
' constructor, which also registers the manager with the validating controller.
Imports HIT.Views
Imports HIT.Contract
Imports HIT.Services
Imports SellaVia.Common

Public Class ValidatingManagerPartialSafetyFactors
    Inherits ValidatingManagerBase

    ''' <summary>
    ''' The form that owns TabControl1; it is used only to switch to the safety-factor tab page.
    ''' </summary>
    Private _wInput As frmInput
    ''' <summary>
    ''' The form that provides the tab page and the input controls to focus.
    ''' </summary>
    Private _wPartialSafetyFactors As frmPartialSafetyFactors

    Public Overrides Sub ManagerValidating(sender As Object, e As ManagerValidatingEventArgs)
        ' Handled is checked here and set by SetFocus, so a message is acted on only while it is
        ' still unhandled.
        If Not Handled Then
            SetFocus(e.ValidatingMessage)
        End If
    End Sub

    ''' <summary>
    ''' The tab is selected before Focus is called so that the target control is on the visible
    ''' page. IDs that are not listed change nothing and leave Handled unchanged.
    ''' </summary>
    Private Sub SetFocus(message As IValidatingMessage)
        Select Case message.ID
            ' Two boxes exist for this value. The NL variant is used only when the normal box is
            ' hidden and the NL box is visible; in every other case the normal box gets focus.
            Case "40110"
                Me._wInput.TabControl1.SelectTab(Me._wPartialSafetyFactors.PSFTabPage)
                Dim textbox As TextBox = Me._wPartialSafetyFactors.gNumEditNL
                If Not textbox.Visible AndAlso Me._wPartialSafetyFactors.gNLNumEditNL.Visible Then
                    textbox = Me._wPartialSafetyFactors.gNLNumEditNL
                End If
                textbox.Focus()
                textbox.SelectAll()
                Me.Handled = True

            ' Uses the same fallback to the NL variant as 40110, for the other pair of boxes.
            Case "40120"
                Me._wInput.TabControl1.SelectTab(Me._wPartialSafetyFactors.PSFTabPage)
                Dim textbox As TextBox = Me._wPartialSafetyFactors.pNumEditNL
                If Not textbox.Visible AndAlso Me._wPartialSafetyFactors.pNLNumEditNL.Visible Then
                    textbox = Me._wPartialSafetyFactors.pNLNumEditNL
                End If
                textbox.Focus()
                textbox.SelectAll()
                Me.Handled = True

            ' From here on each ID has exactly one target control and no fallback.
            Case "40130"
                Me._wInput.TabControl1.SelectTab(Me._wPartialSafetyFactors.PSFTabPage)
                Me._wPartialSafetyFactors.ggNLNumEditNL.Focus()
                Me._wPartialSafetyFactors.ggNLNumEditNL.SelectAll()
                Me.Handled = True

            Case "40140"
                Me._wInput.TabControl1.SelectTab(Me._wPartialSafetyFactors.PSFTabPage)
                Me._wPartialSafetyFactors.mfNLNumEditNL.Focus()
                Me._wPartialSafetyFactors.mfNLNumEditNL.SelectAll()
                Me.Handled = True

            Case "40150"
                Me._wInput.TabControl1.SelectTab(Me._wPartialSafetyFactors.PSFTabPage)
                Me._wPartialSafetyFactors.gSlabPLNumEditNL.Focus()
                Me._wPartialSafetyFactors.gSlabPLNumEditNL.SelectAll()
                Me.Handled = True

            Case "40160"
                Me._wInput.TabControl1.SelectTab(Me._wPartialSafetyFactors.PSFTabPage)
                Me._wPartialSafetyFactors.CoverPLNumEditNL.Focus()
                Me._wPartialSafetyFactors.CoverPLNumEditNL.SelectAll()
                Me.Handled = True

            Case "40170"
                Me._wInput.TabControl1.SelectTab(Me._wPartialSafetyFactors.PSFTabPage)
                Me._wPartialSafetyFactors.BalustradePLNumEditNL.Focus()
                Me._wPartialSafetyFactors.BalustradePLNumEditNL.SelectAll()
                Me.Handled = True

            Case "40180"
                Me._wInput.TabControl1.SelectTab(Me._wPartialSafetyFactors.PSFTabPage)
                Me._wPartialSafetyFactors.pSlabPLNumEditNL.Focus()
                Me._wPartialSafetyFactors.pSlabPLNumEditNL.SelectAll()
                Me.Handled = True

            Case "40190"
                Me._wInput.TabControl1.SelectTab(Me._wPartialSafetyFactors.PSFTabPage)
                Me._wPartialSafetyFactors.mRPLNumEditNL.Focus()
                Me._wPartialSafetyFactors.mRPLNumEditNL.SelectAll()
                Me.Handled = True

            Case "40200"
                Me._wInput.TabControl1.SelectTab(Me._wPartialSafetyFactors.PSFTabPage)
                Me._wPartialSafetyFactors.ExLineLoadsPLNumEditNL.Focus()
                Me._wPartialSafetyFactors.ExLineLoadsPLNumEditNL.SelectAll()
                Me.Handled = True

            ' The two combo-box IDs take the same focus and select-all steps as the text boxes.
            Case "40210"
                Me._wInput.TabControl1.SelectTab(Me._wPartialSafetyFactors.PSFTabPage)
                Me._wPartialSafetyFactors.mueSnowComboBox.Focus()
                Me._wPartialSafetyFactors.mueSnowComboBox.SelectAll()
                Me.Handled = True

            Case "40220"
                Me._wInput.TabControl1.SelectTab(Me._wPartialSafetyFactors.PSFTabPage)
                Me._wPartialSafetyFactors.SaftyClassComboBox.Focus()
                Me._wPartialSafetyFactors.SaftyClassComboBox.SelectAll()
                Me.Handled = True

        End Select
    End Sub

    Public Sub New(wInput As frmInput, wPartialSafetyFactors As frmPartialSafetyFactors)
        MyBase.New()
        Me._wInput = wInput
        Me._wPartialSafetyFactors = wPartialSafetyFactors

        ' Registration only happens when a validating controller is available; otherwise this
        ' manager never receives messages.
        If ValidatingController IsNot Nothing Then
            ValidatingController.Attach(Me)
        End If
    End Sub
End Class
