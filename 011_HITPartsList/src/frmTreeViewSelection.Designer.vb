<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTreeViewSelection
    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTreeViewSelection))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TreeView1 = New SellaVia.Windows.TriStateTreeView()
        Me.ProjectTreeViewImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.SelectAllButton = New System.Windows.Forms.Button()
        Me.SelectionClearButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'TreeView1
        '
        resources.ApplyResources(Me.TreeView1, "TreeView1")
        Me.TreeView1.HideSelection = False
        Me.TreeView1.ImageList = Me.ProjectTreeViewImageList
        Me.TreeView1.Name = "TreeView1"
        '
        'ProjectTreeViewImageList
        '
        Me.ProjectTreeViewImageList.ImageStream = CType(resources.GetObject("ProjectTreeViewImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ProjectTreeViewImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ProjectTreeViewImageList.Images.SetKeyName(0, "FolderClosed.png")
        Me.ProjectTreeViewImageList.Images.SetKeyName(1, "Open02.png")
        Me.ProjectTreeViewImageList.Images.SetKeyName(2, "HIT no active.ico")
        '
        'SelectAllButton
        '
        resources.ApplyResources(Me.SelectAllButton, "SelectAllButton")
        Me.SelectAllButton.Name = "SelectAllButton"
        Me.SelectAllButton.UseVisualStyleBackColor = True
        '
        'SelectionClearButton
        '
        resources.ApplyResources(Me.SelectionClearButton, "SelectionClearButton")
        Me.SelectionClearButton.Name = "SelectionClearButton"
        Me.SelectionClearButton.UseVisualStyleBackColor = True
        '
        'frmTreeViewSelection
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SelectionClearButton)
        Me.Controls.Add(Me.SelectAllButton)
        Me.Controls.Add(Me.TreeView1)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmTreeViewSelection"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TreeView1 As SellaVia.Windows.TriStateTreeView
    Friend WithEvents ProjectTreeViewImageList As System.Windows.Forms.ImageList
    Friend WithEvents SelectAllButton As System.Windows.Forms.Button
    Friend WithEvents SelectionClearButton As System.Windows.Forms.Button

End Class
