Namespace RENVAREX.Views
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTabWindow
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTabWindow))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.ViewEditTabPage = New System.Windows.Forms.TabPage()
        Me.ViewFEMTabPage = New System.Windows.Forms.TabPage()
        Me.View3DTabPage = New System.Windows.Forms.TabPage()
        Me.TabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Controls.Add(Me.ViewEditTabPage)
        Me.TabControl1.Controls.Add(Me.ViewFEMTabPage)
        Me.TabControl1.Controls.Add(Me.View3DTabPage)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'ViewEditTabPage
        '
        resources.ApplyResources(Me.ViewEditTabPage, "ViewEditTabPage")
        Me.ViewEditTabPage.Name = "ViewEditTabPage"
        Me.ViewEditTabPage.UseVisualStyleBackColor = True
        '
        'ViewFEMTabPage
        '
        Me.ViewFEMTabPage.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.ViewFEMTabPage, "ViewFEMTabPage")
        Me.ViewFEMTabPage.Name = "ViewFEMTabPage"
        '
        'View3DTabPage
        '
        resources.ApplyResources(Me.View3DTabPage, "View3DTabPage")
        Me.View3DTabPage.Name = "View3DTabPage"
        Me.View3DTabPage.UseVisualStyleBackColor = True
        '
        'frmTabWindow
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "frmTabWindow"
        Me.TabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents ViewEditTabPage As System.Windows.Forms.TabPage
    Friend WithEvents ViewFEMTabPage As System.Windows.Forms.TabPage
    Friend WithEvents View3DTabPage As TabPage
End Class
End Namespace
