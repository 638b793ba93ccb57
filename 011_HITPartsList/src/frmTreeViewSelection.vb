' First wizard page: shows the project structure from HitData as a checkable tree and, when the
' wizard leaves the page, adds each checked position to the shared parts list and calls
' CreateSumOfPositions. Components become branch nodes with no data element and positions become
' leaf nodes carrying their element; AddPositionAtPartList relies on that difference to tell
' leaves from branches. Select-all and clear set the check state of the whole tree through its
' single root node.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports SellaVia
Imports SellaVia.Data
Imports SellaVia.Windows
Imports HIT.Project

Public Class frmTreeViewSelection
    Implements IWizard

#Region "Variable"
    ''' <summary>
    ''' The main and component icons share index 0, so a collapsed component looks the same as the
    ''' root.
    ''' </summary>
    Private MainIconIndex As Integer = 0
    Private OpenfolderIconIndex As Integer = 1
    Private ComponentIconIndex As Integer = 0
    Private PositionIconIndex As Integer = 2
    Private isBusy As Boolean = False
    Private _PartsListy As PartsListy

#End Region

#Region "Class of Parts list"
    ''' <summary>
    ''' TreeNode that carries its structure element; the element is Nothing for the root and for
    ''' components.
    ''' </summary>
    Private Class DataTreeNode
        Inherits TreeNode
        Public Property NodeDataElement As DataElement = Nothing

        Public Sub New()
        End Sub

        Public Sub New(ByVal text As String)
            MyBase.New(text)
        End Sub

        Public Sub New(ByVal text As String, ByVal children() As TreeNode)
            MyBase.New(text, children)
        End Sub

        Public Sub New(ByVal text As String, ByVal ImageIndex As Integer, ByVal SelectedImageIndex As Integer)
            MyBase.New(text, ImageIndex, SelectedImageIndex)
        End Sub

        Public Sub New(ByVal text As String, ByVal ImageIndex As Integer, ByVal SelectedImageIndex As Integer, ByVal children() As TreeNode)
            MyBase.New(text, ImageIndex, SelectedImageIndex, children)
        End Sub

        ''' <summary>
        ''' Shows only the node text.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Me.Text
        End Function
    End Class
#End Region
    Private Sub frmTreeViewSelection_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim HitData As HitData = HitData.GetInstance()
        _PartsListy = PartsListy.GetInstance()

        With TreeView1
            .BeginUpdate()
            .Nodes.Clear()
            ' With no top-level elements the tree stays empty, which is why the other handlers
            ' check Nodes.Count first.
            If HitData.RootComponent.List.Count > 0 Then

                ' A single checked root labelled with the Positions resource holds every top-level
                ' element.
                Dim MainNode As DataTreeNode = TreeView1.AddTreeNode(Of DataTreeNode)(TreeView1.Nodes, My.Resources.Positions, MainIconIndex, CheckBoxState.Checked)
                For Each itm As StructureElement In HitData.RootComponent.List
                    AddDataTreeNode(MainNode, itm)
                Next
                TreeView1.SelectedNode = TreeView1.Nodes(0)
            End If
            .ExpandAll()
            .EndUpdate()
        End With
        ' Scrolls so the root is at the top after the tree has been expanded.
        TreeView1.TopNode = TreeView1.SelectedNode
    End Sub

    Private Function AddDataTreeNode(ParentNode As DataTreeNode, NewElement As StructureElement) As DataTreeNode
        Dim DataTreeNode As DataTreeNode = Nothing
        ' Elements that are neither component nor position get no node, and Nothing is returned.
        If TypeOf NewElement Is StructureComponent Then
            DataTreeNode = TreeView1.AddTreeNode(Of DataTreeNode)(ParentNode.Nodes, NewElement.Text, ComponentIconIndex, CheckBoxState.Checked)
            ' Nothing marks this node as a branch for AddPositionAtPartList.
            DataTreeNode.NodeDataElement = Nothing
            Dim CurrentComponent As StructureComponent = DirectCast(NewElement, StructureComponent)
            For Each itm As StructureElement In CurrentComponent.List
                AddDataTreeNode(DataTreeNode, itm)
            Next
        Else
            If TypeOf NewElement Is StructurePosition Then
                DataTreeNode = TreeView1.AddTreeNode(Of DataTreeNode)(ParentNode.Nodes, NewElement.Text, PositionIconIndex, CheckBoxState.Checked)
                DataTreeNode.NodeDataElement = NewElement
            End If
        End If
        Return DataTreeNode
    End Function

    ''' <summary>
    ''' Collapse and expand swap icons on any node, so after toggling, a component shows the closed
    ''' or open folder icon.
    ''' </summary>
    Private Sub TreeView1_AfterCollapse(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterCollapse
        With e.Node
            .ImageIndex = MainIconIndex
            .SelectedImageIndex = .ImageIndex
        End With
    End Sub

    Private Sub TreeView1_AfterExpand(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterExpand
        With e.Node
            .ImageIndex = OpenfolderIconIndex
            .SelectedImageIndex = .ImageIndex
        End With
    End Sub

    Private Sub SelectAllButton_Click(sender As Object, e As EventArgs) Handles SelectAllButton.Click
        If TreeView1.Nodes.Count > 0 Then
            TreeView1.SetTreeNodeAndChildrenState(TreeView1.Nodes(0), CheckBoxState.Checked)
        End If
    End Sub

    Private Sub SelectionClearButton_Click(sender As Object, e As EventArgs) Handles SelectionClearButton.Click
        If TreeView1.Nodes.Count > 0 Then
            TreeView1.SetTreeNodeAndChildrenState(TreeView1.Nodes(0), CheckBoxState.Unchecked)
        End If
    End Sub

    Private Sub EscButton_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

    Private Sub ComtinueButton_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

    Public Sub AfterIndexChanged(sender As Object, e As EventArgs) Implements IWizard.AfterIndexChanged

    End Sub

    ''' <summary>
    ''' Skips an empty tree; otherwise walks from the root and then builds the sums of the collected
    ''' positions.
    ''' </summary>
    Public Sub BeforeIndexChanged(sender As Object, e As EventArgs) Implements IWizard.BeforeIndexChanged
        If TreeView1.Nodes.Count > 0 Then
            AddPositionAtPartList(DirectCast(TreeView1.Nodes(0), DataTreeNode))
            _PartsListy.CreateSumOfPositions()
        End If
    End Sub

    Private Sub AddPositionAtPartList(node As DataTreeNode)
        ' A node with an element is a leaf; only checked leaves are added, and unchecked ones are
        ' skipped.
        If node.NodeDataElement IsNot Nothing Then
            If TreeView1.GetTreeNodeState(node) = CheckBoxState.Checked Then
                ' FullPath joins the node texts from the root with the tree's path separator, so
                ' each position is keyed by its place in the tree.
                _PartsListy.AddPosition(node.FullPath, DirectCast(node.NodeDataElement, HitPosition))
            End If
        Else
            ' The cast holds because every node was created as a DataTreeNode.
            For i As Integer = 0 To node.Nodes.Count - 1
                AddPositionAtPartList(DirectCast(node.Nodes(i), DataTreeNode))
            Next
        End If
    End Sub

End Class
