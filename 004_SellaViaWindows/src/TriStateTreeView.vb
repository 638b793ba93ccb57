''' <summary>The tick of a <see cref="TriStateTreeView"/> node; Indeterminate marks a node whose children are ticked in part.</summary>
Public Enum CheckBoxState
    Unchecked = 0
    Checked = 1
    Indeterminate = 2
End Enum

''' <summary>
''' A tree whose nodes carry a three-state tick, shown as the node's state image. Ticking a node
''' ticks or clears all its children; a parent is ticked when all its children are, cleared when
''' none is, and indeterminate otherwise.
''' </summary>
Public Class TriStateTreeView
    Inherits TreeView

    Public Sub New()
        Dim images As New ImageList With {.ImageSize = New Size(16, 16)}
        For Each state As CheckBoxState In {CheckBoxState.Unchecked, CheckBoxState.Checked, CheckBoxState.Indeterminate}
            Dim box As New Bitmap(16, 16)
            Using g = Graphics.FromImage(box)
                g.FillRectangle(Brushes.White, 2, 2, 12, 12)
                g.DrawRectangle(Pens.Black, 2, 2, 12, 12)
                If state = CheckBoxState.Checked Then
                    g.DrawLines(New Pen(Color.Black, 2), {New Point(4, 8), New Point(7, 11), New Point(12, 4)})
                ElseIf state = CheckBoxState.Indeterminate Then
                    g.FillRectangle(Brushes.Gray, 5, 5, 7, 7)
                End If
            End Using
            images.Images.Add(box)
        Next
        StateImageList = images
    End Sub

    ''' <summary>Adds a new node of type T with the text, image and tick to <paramref name="nodes"/>.</summary>
    Public Function AddTreeNode(Of T As {TreeNode, New})(nodes As TreeNodeCollection, text As String, imageIndex As Integer, state As CheckBoxState) As T
        Dim node As New T With {.Text = text, .ImageIndex = imageIndex, .SelectedImageIndex = imageIndex, .StateImageIndex = state}
        nodes.Add(node)
        Return node
    End Function

    Public Function GetTreeNodeState(node As TreeNode) As CheckBoxState
        Return CType(System.Math.Max(node.StateImageIndex, 0), CheckBoxState)
    End Function

    ''' <summary>Sets the tick of the node and all its children, then brings its parents in line.</summary>
    Public Sub SetTreeNodeAndChildrenState(node As TreeNode, state As CheckBoxState)
        SetChildren(node, state)
        Dim parent As TreeNode = node.Parent
        While parent IsNot Nothing
            Dim states = parent.Nodes.Cast(Of TreeNode)().Select(Function(n) GetTreeNodeState(n)).Distinct().ToList()
            parent.StateImageIndex = If(states.Count = 1, states(0), CheckBoxState.Indeterminate)
            parent = parent.Parent
        End While
    End Sub

    Private Sub SetChildren(node As TreeNode, state As CheckBoxState)
        node.StateImageIndex = state
        For Each child As TreeNode In node.Nodes
            SetChildren(child, state)
        Next
    End Sub

    Private Sub Toggle(node As TreeNode)
        SetTreeNodeAndChildrenState(node, If(GetTreeNodeState(node) = CheckBoxState.Checked, CheckBoxState.Unchecked, CheckBoxState.Checked))
    End Sub

    Protected Overrides Sub OnNodeMouseClick(e As TreeNodeMouseClickEventArgs)
        MyBase.OnNodeMouseClick(e)
        If HitTest(e.Location).Location = TreeViewHitTestLocations.StateImage Then Toggle(e.Node)
    End Sub

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        If e.KeyCode = Keys.Space AndAlso SelectedNode IsNot Nothing Then Toggle(SelectedNode)
    End Sub

End Class
