Imports HIT.Project
Imports HIT.Windows
Imports SellaVia.Data
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' A component's name in the explorer and in frmComponent, joined as frmMain joins them: the input
''' forms (frmMainInput) and the explorer on the one HitData.
''' </summary>
<Collection("HitData")>
Public Class ComponentNameTests

    ''' <summary>A new project, then Add component on the explorer's bar; returns the explorer's tree.</summary>
    Private Shared Function AddComponent(main As frmMainInput, explorer As frmProjectExplorer) As TreeView
        main.Show()
        explorer.Display(HitData.GetInstance())
        HitData.GetInstance().Clear()
        Dim bar = explorer.Controls.OfType(Of ToolStrip)().Single()
        Dim item = bar.Items.Cast(Of ToolStripItem)().Single(Function(i) i.Text = "Add component")
        GetType(ToolStrip).GetMethod("OnItemClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(bar, New Object() {New ToolStripItemClickedEventArgs(item)})
        Application.DoEvents()
        Return explorer.Controls.OfType(Of TreeView)().Single()
    End Function

    ''' <summary>Renamed in the tree, the component keeps its new name when the user selects another node.</summary>
    <Fact>
    Public Sub AComponentRenamedInTheTreeKeepsItsNameWhenAnotherNodeIsSelected()
        Using main As New frmMainInput(HitData.GetInstance()), explorer As New frmProjectExplorer()
            Dim tree = AddComponent(main, explorer)
            Dim component = HitData.GetInstance().SelectedElement
            ' The user's label edit ends with AfterLabelEdit.
            GetType(TreeView).GetMethod("OnAfterLabelEdit", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tree, New Object() {New NodeLabelEditEventArgs(tree.SelectedNode, "Loggia West")})
            tree.SelectedNode = tree.Nodes(0)
            Assert.Equal("Loggia West", component.Text)
        End Using
    End Sub

    ''' <summary>A caption typed into the component form shows in the tree at once.</summary>
    <Fact>
    Public Sub ACaptionTypedIntoTheComponentFormShowsInTheTree()
        Using main As New frmMainInput(HitData.GetInstance()), explorer As New frmProjectExplorer()
            Dim tree = AddComponent(main, explorer)
            main.Controls.Find("txtCaption", True).Single().Text = "Loggia West"
            Assert.Equal("Loggia West", tree.SelectedNode.Text)
        End Using
    End Sub

End Class
