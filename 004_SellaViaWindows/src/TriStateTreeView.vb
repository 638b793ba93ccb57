''' <summary>The tick of a <see cref="TriStateTreeView"/> node; Indeterminate marks a node whose children are ticked in part.</summary>
Public Enum CheckBoxState
    Unchecked = 0
    Checked = 1
    Indeterminate = 2
End Enum

''' <summary>
''' A tree with check boxes whose nodes carry a three-state tick. Ticking a node ticks or clears
''' all its children; a parent is ticked when all its children are, cleared when none is, and
''' indeterminate otherwise (shown with an empty box and grey text).
''' </summary>
Public Class TriStateTreeView
    Inherits TreeView

    Private ReadOnly mStates As New Dictionary(Of TreeNode, CheckBoxState)
    Private mUpdating As Boolean

    Public Sub New()
        CheckBoxes = True
    End Sub

    ''' <summary>Adds a new node of type T with the text, image and tick to <paramref name="nodes"/>.</summary>
    Public Function AddTreeNode(Of T As {TreeNode, New})(nodes As TreeNodeCollection, text As String, imageIndex As Integer, state As CheckBoxState) As T
        Dim node As New T With {.Text = text, .ImageIndex = imageIndex, .SelectedImageIndex = imageIndex}
        nodes.Add(node)
        SetState(node, state)
        Return node
    End Function

    Public Function GetTreeNodeState(node As TreeNode) As CheckBoxState
        Dim state As CheckBoxState
        Return If(mStates.TryGetValue(node, state), state, CheckBoxState.Unchecked)
    End Function

    ''' <summary>Sets the tick of the node and all its children, then brings its parents in line.</summary>
    Public Sub SetTreeNodeAndChildrenState(node As TreeNode, state As CheckBoxState)
        SetChildren(node, state)
        Dim parent As TreeNode = node.Parent
        While parent IsNot Nothing
            Dim states = parent.Nodes.Cast(Of TreeNode)().Select(Function(n) GetTreeNodeState(n)).Distinct().ToList()
            SetState(parent, If(states.Count = 1, states(0), CheckBoxState.Indeterminate))
            parent = parent.Parent
        End While
    End Sub

    Private Sub SetChildren(node As TreeNode, state As CheckBoxState)
        SetState(node, state)
        For Each child As TreeNode In node.Nodes
            SetChildren(child, state)
        Next
    End Sub

    Private Sub SetState(node As TreeNode, state As CheckBoxState)
        mStates(node) = state
        mUpdating = True
        Try
            node.Checked = (state = CheckBoxState.Checked)
        Finally
            mUpdating = False
        End Try
        node.ForeColor = If(state = CheckBoxState.Indeterminate, SystemColors.GrayText, Color.Empty)
    End Sub

    ''' <summary>A tick by the user applies to the node's children and parents.</summary>
    Protected Overrides Sub OnAfterCheck(e As TreeViewEventArgs)
        MyBase.OnAfterCheck(e)
        If Not mUpdating Then SetTreeNodeAndChildrenState(e.Node, If(e.Node.Checked, CheckBoxState.Checked, CheckBoxState.Unchecked))
    End Sub

End Class
