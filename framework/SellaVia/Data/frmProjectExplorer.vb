Imports System.Drawing
Imports System.Windows.Forms

Namespace Data

    ''' <summary>
    ''' The project tree: the project header on top, below it the components and positions of the
    ''' root component. A tool bar adds a position or a component, renames or deletes the selected
    ''' element; it wraps its buttons into rows, so none falls into the overflow (under Mono a click
    ''' there never reaches the bar's ItemClicked). Selecting a node selects its element in the data.
    ''' </summary>
    Public Class frmProjectExplorer
        Inherits Form

        ''' <summary>
        ''' Declared WithEvents so a StructureChanged from the data rebuilds the whole tree and a
        ''' SelectedElementChanged moves the tree's selection; it is set only through Data, which
        ''' also rebuilds.
        ''' </summary>
        Private WithEvents mData As StructureData
        ''' <summary>
        ''' LabelEdit lets a node be renamed in place (see the label-edit handlers), and
        ''' HideSelection off keeps the selected node marked while the tool bar or another form has
        ''' the focus.
        ''' </summary>
        Private WithEvents mTree As New TreeView With {.Dock = DockStyle.Fill, .LabelEdit = True, .HideSelection = False}
        Private WithEvents mToolBar As New ToolStrip With {.Dock = DockStyle.Top, .LayoutStyle = ToolStripLayoutStyle.Flow}
        Private ReadOnly mAddPosition As New ToolStripButton("Add position")
        Private ReadOnly mAddComponent As New ToolStripButton("Add component")
        Private ReadOnly mRename As New ToolStripButton("Rename")
        Private ReadOnly mDelete As New ToolStripButton("Delete")
        ''' <summary>
        ''' Remembered by mData_SelectedElementChanged for SetSelectedNode_Position; it may still
        ''' point to a position deleted since, so it is checked against the tree before it is used.
        ''' </summary>
        Private mLastPosition As StructurePosition

        Public Sub New()
            Text = "Project"
            ClientSize = New Size(220, 400)
            ' The tree is added before the bar because docking works from the last control in the
            ' collection, so the bar takes the top first and the filling tree gets the space below
            ' it; in the other order the tree would lie under the bar.
            mToolBar.Items.AddRange({mAddPosition, mAddComponent, mRename, mDelete})
            Controls.Add(mTree)
            Controls.Add(mToolBar)
        End Sub

        ''' <summary>When set, a position's image is chosen by its status (see NodeImage).</summary>
        Public Property ShowStatusInIcon As Boolean

        ''' <summary>Images: 0 project, 1 component, 2 position (with ShowStatusInIcon 2 + PositionStatus).</summary>
        Public Property TreeViewImageList As ImageList
            Get
                Return mTree.ImageList
            End Get
            Set(value As ImageList)
                mTree.ImageList = value
            End Set
        End Property

        ''' <summary>Images of the tool bar buttons in the order add position, add component, rename, delete.</summary>
        Public Property ToolBarImageList As ImageList
            Get
                Return mToolBar.ImageList
            End Get
            Set(value As ImageList)
                mToolBar.ImageList = value
                ' Buttons are matched to images by position and only while the list has one, e.g.
                ' a list of three images leaves Delete without an image; a Nothing list leaves
                ' every index as it was.
                For i = 0 To mToolBar.Items.Count - 1
                    If value IsNot Nothing AndAlso i < value.Images.Count Then mToolBar.Items(i).ImageIndex = i
                Next
            End Set
        End Property

        Public Property Data As StructureData
            Get
                Return mData
            End Get
            Set(value As StructureData)
                mData = value
                Refresh()
            End Set
        End Property

        ''' <summary>Shows the tree of the given data (also where the form is docked into a panel of its host).</summary>
        Public Sub Display(data As StructureData)
            Me.Data = data
            Show()
        End Sub

        ''' <summary>Rebuilds the tree from the data.</summary>
        Public Overrides Sub Refresh()
            ' Drawing is suspended while every node is cleared and rebuilt, so the tree is painted
            ' once.
            mTree.BeginUpdate()
            mTree.Nodes.Clear()
            If mData IsNot Nothing Then
                ' The project node always reads "Project", whatever the project's Text; all
                ' components and positions of the root component hang below it.
                Dim projectNode = NewNode(mData.Project, "Project")
                mTree.Nodes.Add(projectNode)
                AddNodes(projectNode.Nodes, mData.RootComponent)
                projectNode.ExpandAll()
                ' Selecting the node fires AfterSelect, which writes SelectedElement back;
                ' SelectNodeOf only sets a node that differs, so this does not loop.
                SelectNodeOf(mData.SelectedElement)
            End If
            mTree.EndUpdate()
            MyBase.Refresh()
        End Sub

        Private Sub AddNodes(nodes As TreeNodeCollection, component As StructureComponent)
            For Each element In component.List
                Dim node = NewNode(element, element.Text)
                ' Removing before adding keeps exactly one handler per element from this form,
                ' however often Refresh runs; removing a handler that was never added does
                ' nothing.
                RemoveHandler element.TextChanged, AddressOf Element_TextChanged
                AddHandler element.TextChanged, AddressOf Element_TextChanged
                nodes.Add(node)
                If TypeOf element Is StructureComponent Then AddNodes(node.Nodes, DirectCast(element, StructureComponent))
            Next
        End Sub

        Private Sub frmProjectExplorer_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
            ' Walks the elements still under the root component, so they stop calling into the
            ' disposed form.
            If mData IsNot Nothing Then RemoveElementHandlers(mData.RootComponent)
            mData = Nothing
        End Sub

        Private Sub RemoveElementHandlers(component As StructureComponent)
            For Each element In component.List
                RemoveHandler element.TextChanged, AddressOf Element_TextChanged
                If TypeOf element Is StructureComponent Then RemoveElementHandlers(DirectCast(element, StructureComponent))
            Next
        End Sub

        Private Function NewNode(element As StructureElement, text As String) As TreeNode
            Dim node As New TreeNode(text) With {.Tag = element}
            node.ImageIndex = NodeImage(element)
            node.SelectedImageIndex = node.ImageIndex
            Return node
        End Function

        Private Function NodeImage(element As StructureElement) As Integer
            If TypeOf element Is StructureProject Then Return 0
            If TypeOf element Is StructureComponent Then Return 1
            ' With status icons the image index is 2 plus the status value, e.g. a status of 1
            ' gives image 3; any element that is neither project nor component must be a
            ' StructurePosition here, or the cast throws.
            If ShowStatusInIcon Then Return 2 + CInt(DirectCast(element, StructurePosition).Status)
            Return 2
        End Function

        ''' <summary>
        ''' Depth-first search by reference; Nothing when the element has no node, e.g. after it was
        ''' removed from the data.
        ''' </summary>
        Private Function FindNode(nodes As TreeNodeCollection, element As StructureElement) As TreeNode
            For Each node As TreeNode In nodes
                If node.Tag Is element Then Return node
                Dim found = FindNode(node.Nodes, element)
                If found IsNot Nothing Then Return found
            Next
            Return Nothing
        End Function

        Private Sub SelectNodeOf(element As StructureElement)
            Dim node = If(element Is Nothing, Nothing, FindNode(mTree.Nodes, element))
            ' The identity check stops the round trip AfterSelect, SelectedElement,
            ' SelectedElementChanged and back here; a Nothing element or one without a node leaves
            ' the selection as it is.
            If node IsNot Nothing AndAlso mTree.SelectedNode IsNot node Then mTree.SelectedNode = node
        End Sub

        Public Sub SetSelectedNode_Project()
            ' Needs Data to be set; the tree follows through SelectedElementChanged.
            mData.SelectedElement = mData.Project
        End Sub

        ''' <summary>Selects the position selected last, or else the first one.</summary>
        Public Sub SetSelectedNode_Position()
            ' The remembered position counts only while it still has a node, otherwise the first
            ' position in tree order takes its place.
            If mLastPosition Is Nothing OrElse FindNode(mTree.Nodes, mLastPosition) Is Nothing Then
                mLastPosition = FirstPosition(mData.RootComponent)
            End If
            ' With no position in the project the selection stays as it is.
            If mLastPosition IsNot Nothing Then mData.SelectedElement = mLastPosition
        End Sub

        Private Shared Function FirstPosition(component As StructureComponent) As StructurePosition
            For Each element In component.List
                Dim position = TryCast(element, StructurePosition)
                ' A component is searched before its later siblings, e.g. root [component A
                ' [position 1], position 2] gives position 1.
                If position Is Nothing AndAlso TypeOf element Is StructureComponent Then position = FirstPosition(DirectCast(element, StructureComponent))
                If position IsNot Nothing Then Return position
            Next
            Return Nothing
        End Function

#Region "Events"
        Private Sub mData_StructureChanged(sender As Object, e As EventArgs) Handles mData.StructureChanged
            ' Any change of the structure rebuilds the tree completely and expands it again.
            Refresh()
        End Sub

        Private Sub mData_SelectedElementChanged(sender As Object, e As EventArgs) Handles mData.SelectedElementChanged
            If TypeOf mData.SelectedElement Is StructurePosition Then mLastPosition = DirectCast(mData.SelectedElement, StructurePosition)
            SelectNodeOf(mData.SelectedElement)
        End Sub

        ''' <summary>A caption set elsewhere (e.g. typed into the component's form) shows at once.</summary>
        Private Sub Element_TextChanged(sender As Object, e As EventArgs)
            Dim node = FindNode(mTree.Nodes, DirectCast(sender, StructureElement))
            ' Only the node's caption changes, so no rebuild is needed for a rename made
            ' elsewhere.
            If node IsNot Nothing Then node.Text = DirectCast(sender, StructureElement).Text
        End Sub

        Private Sub mTree_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles mTree.AfterSelect
            ' Guarded because AfterSelect can fire while no data is set.
            If mData IsNot Nothing Then mData.SelectedElement = DirectCast(e.Node.Tag, StructureElement)
        End Sub

        Private Sub mTree_BeforeLabelEdit(sender As Object, e As NodeLabelEditEventArgs) Handles mTree.BeforeLabelEdit
            ' The project node cannot be renamed, since its caption is not the project's Text.
            e.CancelEdit = TypeOf e.Node.Tag Is StructureProject
        End Sub

        Private Sub mTree_AfterLabelEdit(sender As Object, e As NodeLabelEditEventArgs) Handles mTree.AfterLabelEdit
            ' A blank label is refused and the node keeps its old caption; any other label goes to
            ' the data, whose TextChanged then reaches Element_TextChanged.
            If String.IsNullOrWhiteSpace(e.Label) Then
                e.CancelEdit = True
            Else
                mData.RenameElement(DirectCast(e.Node.Tag, StructureElement), e.Label)
            End If
        End Sub

        Private Sub mToolBar_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles mToolBar.ItemClicked
            If mData Is Nothing Then Return
            ' Read before any action, so Delete acts on the element selected when the button was
            ' clicked.
            Dim selected = mData.SelectedElement
            If e.ClickedItem Is mAddPosition Then
                ' The new name is the first free number from the element count plus one, e.g.
                ' elements "1", "2", "4" start at 4, which is taken, so the position is named "5".
                Dim number = mData.CurrentComponent.List.Count + 1
                While mData.CurrentComponentContains(number.ToString()) IsNot Nothing
                    number += 1
                End While
                mData.AddElement(mData.NewPosition(number.ToString()))
            ElseIf e.ClickedItem Is mAddComponent Then
                ' The new component is selected at once, so the next added element can go into it.
                mData.SelectedElement = mData.AddComponent("Component")
            ElseIf e.ClickedItem Is mRename Then
                ' Only starts the edit; BeforeLabelEdit and AfterLabelEdit decide whether it is
                ' kept.
                If mTree.SelectedNode IsNot Nothing Then mTree.SelectedNode.BeginEdit()
            ElseIf e.ClickedItem Is mDelete Then
                ' Neither the project header nor an empty selection can be deleted.
                If selected Is Nothing OrElse TypeOf selected Is StructureProject Then Return
                ' The form's caption titles the question, and nothing is removed unless the answer
                ' is Yes.
                If MessageBox.Show(String.Format("Delete ""{0}""?", selected.Text), Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    mData.RemoveElement(selected)
                End If
            End If
        End Sub
#End Region

    End Class

End Namespace
