' Hosts three input forms that share one StructureData, docked into the same input panel, and
' shows whichever one matches the type of the selected element. It also docks the main control of
' a new view area into the views panel. The selection-type event from the shared data drives which
' form is active.
Imports SellaVia.Data
Imports HIT.Project
Imports HIT.Project.Contracts
Imports HIT.Contract

Public Class frmMainInput
#Region "Own"
    Private WithEvents mData As StructureData
#End Region
    Sub New()
        ' Dieser Aufruf ist für den Komponenten-Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub
    Private wInput As frmInput
    Private wProject As frmProject
    Private wComponent As frmComponent
    ''' <summary>
    ''' All three child forms get the same data instance, so edits in any of them change one shared
    ''' model.
    ''' </summary>
    Sub New(Data As StructureData)
        Me.New()
        mData = Data
        wInput = New frmInput(mData)
        wProject = New frmProject(mData)
        wComponent = New frmComponent(mData)
    End Sub

    ''' <summary>
    ''' Setting a WithEvents field to Nothing also detaches its event handlers from the data object.
    ''' </summary>
    Private Sub frmMainInput_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        mData = Nothing
    End Sub
    ''' <summary>
    ''' Each form is docked before being hidden or shown; the generic input form is the one visible
    ''' initially.
    ''' </summary>
    Private Sub frmMainInput_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        frmMain.DockWinInControl(wProject, InputPanel)
        wProject.Hide()
        frmMain.DockWinInControl(wComponent, InputPanel)
        wComponent.Hide()
        frmMain.DockWinInControl(wInput, InputPanel)
        wInput.Show()

        Dim mViewArea As IViewArea = New ViewArea
        If (mViewArea.MainControl IsNot Nothing) Then
            SellaVia.HelpFunction.DockWinInControl(mViewArea.MainControl, ViewsPanel)
            mViewArea.MainControl.Show()
        End If
    End Sub

    ''' <summary>
    ''' Projects select wProject and components select wComponent; anything else, including no
    ''' selection, falls back to wInput.
    ''' </summary>
    Private Sub mData_SelectedElementTypeChanged(sender As Object, e As EventArgs) Handles mData.SelectedElementTypeChanged
        If (TypeOf mData.SelectedElement Is StructureProject) Then
            mData.ActivateForm(wProject)
        ElseIf (TypeOf mData.SelectedElement Is StructureComponent) Then
            mData.ActivateForm(wComponent)
        Else
            mData.ActivateForm(wInput)
        End If
    End Sub
End Class
