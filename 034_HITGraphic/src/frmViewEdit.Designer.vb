<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewEdit
    Inherits SellaVia.ViewGraphic.frmViewEdit2D

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'Note: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewEdit))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.ToolsToolStrip = New System.Windows.Forms.ToolStrip()
		Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
		Me.CompositeToolStripButton = New System.Windows.Forms.ToolStripButton()
		Me.VisibilityToolStrip = New System.Windows.Forms.ToolStrip()
		Me.PlanToolStripButton = New System.Windows.Forms.ToolStripButton()
		Me.LayingSectionToolStripButton = New System.Windows.Forms.ToolStripButton()
		Me.DetailGraphicToolStripButton = New System.Windows.Forms.ToolStripButton()
		Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
		Me.CutToolStripButton = New System.Windows.Forms.ToolStripButton()
		Me.BearingToolStripButton = New System.Windows.Forms.ToolStripButton()
		Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
		Me.DetailToolStripButton = New System.Windows.Forms.ToolStripButton()
		Me.LegendToolStripButton = New System.Windows.Forms.ToolStripButton()
		Me.MeasureContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
		Me.ToolStripContainer1.ContentPanel.SuspendLayout()
		Me.ToolStripContainer1.SuspendLayout()
		CType(Me.ViewBox, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.ToolsToolStrip.SuspendLayout()
		Me.VisibilityToolStrip.SuspendLayout()
		Me.SuspendLayout()
		'
		'ToolStripContainer1
		'
		Me.ToolStripContainer1.BottomToolStripPanelVisible = True
		'
		'ToolStripContainer1.ContentPanel
		'
		Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.ToolsToolStrip)
		Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.VisibilityToolStrip)
		resources.ApplyResources(Me.ToolStripContainer1.ContentPanel, "ToolStripContainer1.ContentPanel")
		Me.ToolStripContainer1.LeftToolStripPanelVisible = True
		Me.ToolStripContainer1.RightToolStripPanelVisible = True
		Me.ToolStripContainer1.TopToolStripPanelVisible = True
		'
		'ViewBox
		'
		Me.ViewBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		'
		'ToolsToolStrip
		'
		resources.ApplyResources(Me.ToolsToolStrip, "ToolsToolStrip")
		Me.ToolsToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.CompositeToolStripButton})
		Me.ToolsToolStrip.Name = "ToolsToolStrip"
		'
		'ToolStripLabel1
		'
		Me.ToolStripLabel1.Name = "ToolStripLabel1"
		resources.ApplyResources(Me.ToolStripLabel1, "ToolStripLabel1")
		'
		'CompositeToolStripButton
		'
		Me.CompositeToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		resources.ApplyResources(Me.CompositeToolStripButton, "CompositeToolStripButton")
		Me.CompositeToolStripButton.Name = "CompositeToolStripButton"
		'
		'VisibilityToolStrip
		'
		resources.ApplyResources(Me.VisibilityToolStrip, "VisibilityToolStrip")
		Me.VisibilityToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PlanToolStripButton, Me.LayingSectionToolStripButton, Me.DetailGraphicToolStripButton, Me.ToolStripSeparator1, Me.CutToolStripButton, Me.BearingToolStripButton, Me.ToolStripSeparator2, Me.DetailToolStripButton, Me.LegendToolStripButton})
		Me.VisibilityToolStrip.Name = "VisibilityToolStrip"
		'
		'PlanToolStripButton
		'
		Me.PlanToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		resources.ApplyResources(Me.PlanToolStripButton, "PlanToolStripButton")
		Me.PlanToolStripButton.Name = "PlanToolStripButton"
		'
		'LayingSectionToolStripButton
		'
		Me.LayingSectionToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		resources.ApplyResources(Me.LayingSectionToolStripButton, "LayingSectionToolStripButton")
		Me.LayingSectionToolStripButton.Name = "LayingSectionToolStripButton"
		'
		'DetailGraphicToolStripButton
		'
		Me.DetailGraphicToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		resources.ApplyResources(Me.DetailGraphicToolStripButton, "DetailGraphicToolStripButton")
		Me.DetailGraphicToolStripButton.Name = "DetailGraphicToolStripButton"
		'
		'ToolStripSeparator1
		'
		Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
		resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
		'
		'CutToolStripButton
		'
		Me.CutToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		resources.ApplyResources(Me.CutToolStripButton, "CutToolStripButton")
		Me.CutToolStripButton.Name = "CutToolStripButton"
		'
		'BearingToolStripButton
		'
		Me.BearingToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		resources.ApplyResources(Me.BearingToolStripButton, "BearingToolStripButton")
		Me.BearingToolStripButton.Name = "BearingToolStripButton"
		'
		'ToolStripSeparator2
		'
		Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
		resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
		'
		'DetailToolStripButton
		'
		Me.DetailToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		resources.ApplyResources(Me.DetailToolStripButton, "DetailToolStripButton")
		Me.DetailToolStripButton.Name = "DetailToolStripButton"
		'
		'LegendToolStripButton
		'
		Me.LegendToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		resources.ApplyResources(Me.LegendToolStripButton, "LegendToolStripButton")
		Me.LegendToolStripButton.Name = "LegendToolStripButton"
		'
		'MeasureContextMenuStrip
		'
		Me.MeasureContextMenuStrip.Name = "MeasureContextMenuStrip"
		resources.ApplyResources(Me.MeasureContextMenuStrip, "MeasureContextMenuStrip")
		'
		'frmViewEdit
		'
		resources.ApplyResources(Me, "$this")
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.Name = "frmViewEdit"
		Me.Controls.SetChildIndex(Me.ToolStripContainer1, 0)
		Me.ToolStripContainer1.ContentPanel.ResumeLayout(False)
		Me.ToolStripContainer1.ContentPanel.PerformLayout()
		Me.ToolStripContainer1.ResumeLayout(False)
		Me.ToolStripContainer1.PerformLayout()
		CType(Me.ViewBox, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ToolsToolStrip.ResumeLayout(False)
		Me.ToolsToolStrip.PerformLayout()
		Me.VisibilityToolStrip.ResumeLayout(False)
		Me.VisibilityToolStrip.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Friend WithEvents ToolsToolStrip As System.Windows.Forms.ToolStrip
	Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
	Friend WithEvents CompositeToolStripButton As System.Windows.Forms.ToolStripButton
	Friend WithEvents VisibilityToolStrip As ToolStrip
	Friend WithEvents PlanToolStripButton As ToolStripButton
	Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
	Friend WithEvents CutToolStripButton As ToolStripButton
	Friend WithEvents BearingToolStripButton As ToolStripButton
	Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
	Friend WithEvents DetailToolStripButton As ToolStripButton
	Friend WithEvents LegendToolStripButton As ToolStripButton
	Friend WithEvents MeasureContextMenuStrip As ContextMenuStrip
	Friend WithEvents LayingSectionToolStripButton As ToolStripButton
	Friend WithEvents DetailGraphicToolStripButton As ToolStripButton
End Class
