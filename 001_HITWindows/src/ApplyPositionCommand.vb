' Adds the position being edited to the current component, or replaces an existing one with the
' same name. The constructor gets the structure data and the view controller once. Execute ignores
' its parameter and always works on the controller's current model.
Imports SellaVia.Common
Imports SellaVia.Data
Imports HIT.Project
Imports HIT.Services

Public Class ApplyPositionCommand
    Implements ICommand

    ''' <summary>
    ''' Structure data obtained once from HitData; Execute looks up, adds and replaces positions
    ''' through it.
    ''' </summary>
    Private mData As StructureData
    Private m_ViewController As IViewController

    Public Sub New()
        mData = HitData.GetInstance()
        m_ViewController = DirectCast(ApplicationServices.GetInstance.GetService(GetType(IViewController)), IViewController)
    End Sub

#Region "ICommand"
    Public Event CanExecuteChanged As System.EventHandler Implements ICommand.CanExecuteChanged

    'If poisiton Name not exists, add a new position and its child.
    'If exists, replace all exists child.
    Private Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
        Return True
    End Function

    Private Sub Execute(parameter As Object) Implements ICommand.Execute
        ' The model is expected to be a HitPosition; any other model type makes DirectCast throw.
        Dim newPos As HitPosition = DirectCast(m_ViewController.Model, HitPosition)
        Dim existsPos As StructureElement
        ' The lookup uses only the position's Text, so two positions with the same text count as
        ' the same position.
        existsPos = mData.CurrentComponentContains(newPos.Text)
        If existsPos IsNot Nothing Then
            ' If the user answers No, nothing changes and the new position is dropped.
            If MessageBox.Show(My.Resources.InputResources.PositionExists, My.Resources.InputResources.InfoText,
                MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                mData.ReplaceElement(existsPos, newPos, True)
            End If
        Else
            mData.AddElement(newPos)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Public overloads let callers run the command without a parameter, since the ICommand members
    ''' are private.
    ''' </summary>
    Public Function CanExecute() As Boolean
        Return CanExecute(Nothing)
    End Function

    Public Sub Execute()
        [Execute](Nothing)
    End Sub
End Class
