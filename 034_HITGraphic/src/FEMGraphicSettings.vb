' Shows a modal dialog whose tree view mirrors the part picture's collection of views, with one
' checkable node per element and nested nodes for its sub-collections, so the user can switch
' visibility on and off. Display keeps the picture for later use, rebuilds the tree, then shows
' the dialog. Each node holds a reference to its element. Checking a node writes Visible back to
' that element and refreshes the picture's viewport only when the value actually changes.
Imports SellaVia
Imports SellaVia.Common
Imports HIT.Contract
Imports SellaVia.ViewGraphic

''' <summary>
''' SellaVia有限元软件中绘图相关设置窗体
''' </summary>
''' <remarks>1.确定是否可见：在树状列表中选中</remarks>
Public Class FEMGraphicSettings
    Inherits Form

    Private _Graphic As vp_PartPicture = Nothing
    ''' <summary>
    ''' Blocks until the dialog closes. The tree is cleared and rebuilt on every call, so nodes
    ''' never pile up across repeated calls.
    ''' </summary>
    Public Sub Display(ByVal graphic As vp_PartPicture)
        _Graphic = graphic
        SetTreeView(graphic)
        Me.ShowDialog()
    End Sub

    '用视图中所有的图集来设置可见选项，每个设置TreeView节点是该图集，下面若有子图集，以此向下创建
    Private Sub SetTreeView(ByVal graphic As vp_PartPicture)
        ' BeginUpdate and EndUpdate wrap the rebuild so the control repaints once, after
        ' ExpandAll, instead of once for every added node.
        VisibleTreeView.BeginUpdate()
        VisibleTreeView.Nodes.Clear()
        For i = 0 To graphic.Collection.Count - 1
            AddDataTreeNode(Of vp_ViewBase)(Nothing, graphic.Collection(i))
        Next
        VisibleTreeView.ExpandAll()
        VisibleTreeView.EndUpdate()
    End Sub

    '添加节点 
    Private Function AddDataTreeNode(Of T As {IComposite(Of T), vp_ViewBase})(ByVal ParentNode As DataTreeNode(Of T),
                                                                              ByVal NewElement As T) As DataTreeNode(Of T)
        If NewElement Is Nothing Then Return Nothing
        Dim Node As DataTreeNode(Of T) = Nothing
        ' An element whose description comes back as Nothing gets no node, and its whole subtree
        ' is skipped with it.
        Dim s = DescriptionAttribute.GetDescription(NewElement)
        If Not s Is Nothing Then
            If ParentNode Is Nothing Then
                Dim index As Integer = VisibleTreeView.Nodes.Add(New DataTreeNode(Of T)(s))
                Node = CType(VisibleTreeView.Nodes(index), DataTreeNode(Of T))
            Else
                Dim index As Integer = ParentNode.Nodes.Add(New DataTreeNode(Of T)(s))
                Node = CType(ParentNode.Nodes(index), DataTreeNode(Of T))
            End If
            Node.NodeDataElement = NewElement
            ' Setting Checked here raises AfterCheck during the build. The value already matches
            ' Visible, so the handler neither writes to the element nor refreshes.
            Node.Checked = NewElement.Visible
            If Not NewElement.List Is Nothing Then
                For i = 0 To NewElement.List.Count - 1
                    AddDataTreeNode(Of T)(Node, NewElement.List(i))
                Next
            End If
            Return Node
        Else
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' 自定义节点类
    ''' </summary>
    Private Class DataTreeNode(Of T)
        Inherits TreeNode
        Public Property NodeDataElement As T = Nothing
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(text As String)
            MyBase.New(text)
        End Sub

        Public Sub New(text As String, children() As TreeNode)
            MyBase.New(text, children)
        End Sub

        Public Sub New(text As String, imageIndex As Integer, selectedImageIndex As Integer)
            MyBase.New(text, imageIndex, selectedImageIndex)
        End Sub


        Public Sub New(text As String, imageIndex As Integer, selectedImageIndex As Integer, children() As TreeNode)
            MyBase.New(text, imageIndex, selectedImageIndex, children)
        End Sub


        Public Overrides Function ToString() As String
            Return Me.Text
        End Function
    End Class

    Private Sub CloseButton_Click(sender As Object, e As EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    Private Sub VisibleTreeView_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles VisibleTreeView.AfterCheck
        ' The cast holds because SetTreeView builds every node with T as vp_ViewBase. Comparing
        ' first avoids needless viewport refreshes.
        If CType(e.Node, DataTreeNode(Of vp_ViewBase)).NodeDataElement.Visible <> e.Node.Checked Then
            CType(e.Node, DataTreeNode(Of vp_ViewBase)).NodeDataElement.Visible = e.Node.Checked
            _Graphic.Viewport.Refresh()
        End If
    End Sub
End Class
