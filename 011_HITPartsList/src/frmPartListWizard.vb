' Hosts a two-page wizard that builds the parts list: a tree page for choosing positions and a
' tables page, both docked into one panel and driven by a generic controller. Next and Back only
' forward to the controller, whose AfterIndexChanged event lets the host bring the current page to
' the front and relabel its buttons; on the last page Next reads Finish and an export button
' appears. The Finished, Export and Esc paths each store a result and a matching DialogResult
' before closing, and the caller reads Result afterwards. Window bounds persist under the
' PartsListWizard settings section.
Imports System.Windows.Forms
Imports SellaVia
#Region "Wizard Interface"
''' <summary>
''' Pages implement this pair so they can react around a page change; the tree page uses
''' BeforeIndexChanged to push its checked positions into the parts list.
''' </summary>
Public Interface IWizard
    Sub BeforeIndexChanged(sender As Object, e As EventArgs)
    Sub AfterIndexChanged(sender As Object, e As EventArgs)
End Interface

Public Enum EWizardResult
    Canceled
    Print
    ExcelExport
End Enum

Public Interface IWizardController

    ReadOnly Property WizardForms As Generic.List(Of IWizard)
    ReadOnly Property Index As Integer
    Sub SetContinue()
    Sub SetBack()
    Sub Cancel()
    Sub Run()


    Event BeforeIndexChanged(sender As Object, e As EventArgs)
    Event AfterIndexChanged(sender As Object, e As EventArgs)
    Event Finished(sender As Object, e As EventArgs)

End Interface


#End Region
Public Class frmPartListWizard
    ''' <summary>
    ''' Owns the pages and the outcome; the Result property below only passes through to it.
    ''' </summary>
    Private _WizardController As New WizardController(Of Form)()

#Region "Properties"
    Public Property Result As EWizardResult
        Get
            Return _WizardController.Result
        End Get
        Set(value As EWizardResult)
            _WizardController.Result = value
        End Set
    End Property

#End Region

    Private Sub frmPartListWizard_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadSettings()
        ' Clearing the shared parts list first keeps positions from an earlier wizard run from
        ' being counted again.
        PartsListy.GetInstance().Clear()
        _WizardController.WizardForms.Add(New frmTreeViewSelection())
        Dim frmPartListTables As New frmPartListTables()
        _WizardController.WizardForms.Add(frmPartListTables)
        For Index = 0 To _WizardController.WizardForms.Count - 1
            ' All pages are docked and shown at once; the current one is brought to the front on
            ' each index change, so the order of Add fixes the page order.
            SellaVia.HelpFunction.DockWinInControl(DirectCast(_WizardController.WizardForms(Index), Form), DockPanel)
            DirectCast(_WizardController.WizardForms(Index), Form).Show()
        Next
        AddHandler _WizardController.AfterIndexChanged, AddressOf WizardController_AfterIndexChanged
        ' The tables page subscribes before the host, and multicast handlers run in subscription
        ' order, so it handles Finished before the host closes the form.
        AddHandler _WizardController.Finished, AddressOf frmPartListTables.PartListTables_Finished
        AddHandler _WizardController.Finished, AddressOf WizardController_Finished
        ' Back stays disabled on the first page.
        BackButton.Enabled = _WizardController.Index <> 0
        ' Export is hidden until the last page is reached.
        btnExport.Visible = False
        _WizardController.Run()

    End Sub

    ''' <summary>
    ''' The pages were docked into this form, so they are closed and disposed with it before the
    ''' bounds are saved.
    ''' </summary>
    Private Sub frmPartListWizard_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        For Index = 0 To _WizardController.WizardForms.Count - 1
            Dim frm As Form = DirectCast(_WizardController.WizardForms(Index), Form)
            frm.Close()
            frm.Dispose()
        Next
        SaveSettings()
    End Sub

    Private Sub ComtinueButton_Click(sender As Object, e As EventArgs) Handles ComtinueButton.Click
        _WizardController.SetContinue()
    End Sub

    Private Sub BackButton_Click(sender As Object, e As EventArgs) Handles BackButton.Click
        _WizardController.SetBack()
    End Sub

    Private Sub WizardController_AfterIndexChanged(sender As Object, e As EventArgs)
        DirectCast(_WizardController.WizardForms(_WizardController.Index), Form).BringToFront()
        BackButton.Enabled = _WizardController.Index <> 0
        ' With two pages the last index is 1: Index 1 = Count 2 - 1, so Next becomes Finish.
        If _WizardController.Index = _WizardController.WizardForms.Count - 1 Then
            ComtinueButton.Text = My.Resources.Finish
            btnExport.Visible = True
        Else
            ' Resets the label only when leaving the last page, which is the only case where it
            ' reads Finish.
            If ComtinueButton.Text = My.Resources.Finish Then
                ComtinueButton.Text = My.Resources.NextString
                btnExport.Visible = False
            End If
        End If

    End Sub
    Private Sub WizardController_Finished(sender As Object, e As EventArgs)
        ' Finishing always means print; export uses its own button.
        _WizardController.Result = EWizardResult.Print
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub EscButton_Click(sender As Object, e As EventArgs) Handles EscButton.Click
        _WizardController.Result = EWizardResult.Canceled
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub LoadSettings()
        ' Each stored value falls back to the current one when absent.
        Me.Left = CType(SellaVia.Setting.GetValue("PartsListWizard", "Left", CObj(Me.Left)), Integer)
        Me.Top = CType(SellaVia.Setting.GetValue("PartsListWizard", "Top", CObj(Me.Top)), Integer)
        Me.Height = CType(SellaVia.Setting.GetValue("PartsListWizard", "Height", CObj(Me.Size.Height)), Integer)
        Me.Width = CType(SellaVia.Setting.GetValue("PartsListWizard", "Width", CObj(Me.Size.Width)), Integer)
        ' WindowState is stored as the enum name and parsed back.
        Me.WindowState = SellaVia.HelpFunction.ParseEnum(Of System.Windows.Forms.FormWindowState)(SellaVia.Setting.GetValue("PartsListWizard", "WindowState", CObj(System.Windows.Forms.FormWindowState.Normal.ToString())).ToString)
    End Sub

    Private Sub SaveSettings()

        ' Bounds are saved only in the normal state so maximized bounds don't replace the restored
        ' size; a minimized state is never stored, so the wizard does not reopen minimized.
        If Me.WindowState = FormWindowState.Normal Then
            SellaVia.Setting.SetValue("PartsListWizard", "Left", Me.Left.ToString())
            SellaVia.Setting.SetValue("PartsListWizard", "Top", Me.Top.ToString())
            SellaVia.Setting.SetValue("PartsListWizard", "Height", Me.Height.ToString())
            SellaVia.Setting.SetValue("PartsListWizard", "Width", Me.Width.ToString())
        End If
        If Me.WindowState <> FormWindowState.Minimized Then
            SellaVia.Setting.SetValue("PartsListWizard", "WindowState", Me.WindowState.ToString())
        End If
    End Sub

    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click
        _WizardController.Result = EWizardResult.ExcelExport
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
