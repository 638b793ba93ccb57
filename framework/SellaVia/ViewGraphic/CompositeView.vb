Imports System.Drawing
Imports System.Windows.Forms
Imports SellaVia.ViewGraphic

''' <summary>
''' A window listing the parts of a picture as a tree; unchecking a part hides it in the
''' picture, checking shows it again.
''' </summary>
Public Class CompositeView
    Inherits Form

    Private ReadOnly mTree As New TreeView() With {.Dock = DockStyle.Fill, .CheckBoxes = True}
    Private mSource As IComposite(Of vp_ViewBase)
    ''' <summary>
    ''' Set while the list is rebuilt: AddNode sets node.Checked, which raises AfterCheck, and
    ''' without this flag every filled node would write its own state back to the item and refresh
    ''' its viewport.
    ''' </summary>
    Private mFilling As Boolean

    Public Sub New()
        Text = "Composite"
        ClientSize = New Size(300, 400)
        Controls.Add(mTree)
        AddHandler mTree.AfterCheck, AddressOf Tree_AfterCheck
    End Sub

    ''' <summary>The tree shown; setting it rebuilds the list.</summary>
    Public Property PictureSource As IComposite(Of vp_ViewBase)
        Get
            Return mSource
        End Get
        Set(value As IComposite(Of vp_ViewBase))
            ' The source is stored before the tree is filled, and assigning any value, Nothing
            ' included, clears the list and opens the window if it is hidden.
            mSource = value
            mFilling = True
            mTree.BeginUpdate()
            mTree.Nodes.Clear()
            If value IsNot Nothing AndAlso value.List IsNot Nothing Then
                For Each item In value.List
                    AddNode(mTree.Nodes, item)
                Next
            End If
            mTree.EndUpdate()
            mFilling = False
            If Not Visible Then Show()
        End Set
    End Property

    ''' <summary>Shows the parts of picture.</summary>
    Public Sub Display(picture As vp_Picture)
        PictureSource = picture
    End Sub

    Private Sub AddNode(nodes As TreeNodeCollection, item As vp_ViewBase)
        ' The node text is the runtime type name of the item, so parts of the same type look
        ' alike; the item itself rides in Tag for Tree_AfterCheck.
        Dim node = nodes.Add(item.GetType().Name)
        node.Tag = item
        node.Checked = item.Visible
        ' Recurses through List; a Nothing list is a leaf.
        If item.List IsNot Nothing Then
            For Each child In item.List
                AddNode(node.Nodes, child)
            Next
        End If
    End Sub

    Private Sub Tree_AfterCheck(sender As Object, e As TreeViewEventArgs)
        If mFilling Then Exit Sub
        Dim item = CType(e.Node.Tag, vp_ViewBase)
        ' Only the item of the node whose box changed is updated; the nodes below it and their
        ' items keep their own state.
        item.Visible = e.Node.Checked
        If item.Viewport IsNot Nothing Then item.Viewport.Refresh()
    End Sub
End Class
