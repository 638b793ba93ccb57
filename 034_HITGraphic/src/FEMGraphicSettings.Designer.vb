<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FEMGraphicSettings
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FEMGraphicSettings))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.VisibleTabPage = New System.Windows.Forms.TabPage()
        Me.VisibleTreeView = New System.Windows.Forms.TreeView()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.VisibleTabPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.VisibleTabPage)
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'VisibleTabPage
        '
        Me.VisibleTabPage.Controls.Add(Me.VisibleTreeView)
        resources.ApplyResources(Me.VisibleTabPage, "VisibleTabPage")
        Me.VisibleTabPage.Name = "VisibleTabPage"
        Me.VisibleTabPage.UseVisualStyleBackColor = True
        '
        'VisibleTreeView
        '
        Me.VisibleTreeView.CheckBoxes = True
        resources.ApplyResources(Me.VisibleTreeView, "VisibleTreeView")
        Me.VisibleTreeView.Name = "VisibleTreeView"
        '
        'CloseButton
        '
        resources.ApplyResources(Me.CloseButton, "CloseButton")
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'FEMGraphicSettings
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FEMGraphicSettings"
        Me.TabControl1.ResumeLayout(False)
        Me.VisibleTabPage.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents VisibleTabPage As TabPage
    Friend WithEvents VisibleTreeView As TreeView
    Friend WithEvents CloseButton As Button
End Class
