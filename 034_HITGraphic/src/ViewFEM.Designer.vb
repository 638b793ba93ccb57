<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class ViewFEM
    Inherits SellaVia.ViewGraphic.frmViewEdit3D

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ViewFEM))
        Me.DebugToolStrip = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.SupportReactionToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ConditionOfEquilibriumDebugToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.BearingToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.DeformationDebugToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.FemSettingToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.CompositeToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.WorkToolStrip = New System.Windows.Forms.ToolStrip()
        Me.ConditionOfEquilibriumToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.DistributedLoadToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.PointLoadToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.VzToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.MToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.DeformationToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.LoadCasesToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.CombinationsToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ExtremeToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.MinMaxToolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.MaxToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.MinToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.NumberToolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.NumberToolStripComboBox = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.WorkToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.FElementsVisibleToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.FElementsMarkingVisibleToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.FENodesVisibleToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.FENodesMarkingVisibleToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.DefomationValuesVisibilitySeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.DefomationValuesVisibilityToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.UnitVisibleToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.MeasureContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripContainer1.ContentPanel.SuspendLayout()
        Me.ToolStripContainer1.SuspendLayout()
        CType(Me.ViewBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DebugToolStrip.SuspendLayout()
        Me.WorkToolStrip.SuspendLayout()
        Me.WorkToolStrip2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStripContainer1
        '
        Me.ToolStripContainer1.BottomToolStripPanelVisible = True
        resources.ApplyResources(Me.ToolStripContainer1.ContentPanel, "ToolStripContainer1.ContentPanel")
        Me.ToolStripContainer1.LeftToolStripPanelVisible = True
        Me.ToolStripContainer1.RightToolStripPanelVisible = True
        Me.ToolStripContainer1.TopToolStripPanelVisible = True
        '
        'DebugToolStrip
        '
        resources.ApplyResources(Me.DebugToolStrip, "DebugToolStrip")
        Me.DebugToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.SupportReactionToolStripButton, Me.ConditionOfEquilibriumDebugToolStripButton, Me.BearingToolStripButton, Me.DeformationDebugToolStripButton, Me.ToolStripSeparator1, Me.FemSettingToolStripButton, Me.CompositeToolStripButton})
        Me.DebugToolStrip.Name = "DebugToolStrip"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        resources.ApplyResources(Me.ToolStripLabel1, "ToolStripLabel1")
        '
        'SupportReactionToolStripButton
        '
        Me.SupportReactionToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.SupportReactionToolStripButton, "SupportReactionToolStripButton")
        Me.SupportReactionToolStripButton.Name = "SupportReactionToolStripButton"
        '
        'ConditionOfEquilibriumDebugToolStripButton
        '
        Me.ConditionOfEquilibriumDebugToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ConditionOfEquilibriumDebugToolStripButton, "ConditionOfEquilibriumDebugToolStripButton")
        Me.ConditionOfEquilibriumDebugToolStripButton.Name = "ConditionOfEquilibriumDebugToolStripButton"
        '
        'BearingToolStripButton
        '
        Me.BearingToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BearingToolStripButton, "BearingToolStripButton")
        Me.BearingToolStripButton.Name = "BearingToolStripButton"
        '
        'DeformationDebugToolStripButton
        '
        Me.DeformationDebugToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.DeformationDebugToolStripButton, "DeformationDebugToolStripButton")
        Me.DeformationDebugToolStripButton.Name = "DeformationDebugToolStripButton"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'FemSettingToolStripButton
        '
        Me.FemSettingToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.FemSettingToolStripButton, "FemSettingToolStripButton")
        Me.FemSettingToolStripButton.Name = "FemSettingToolStripButton"
        '
        'CompositeToolStripButton
        '
        Me.CompositeToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.CompositeToolStripButton, "CompositeToolStripButton")
        Me.CompositeToolStripButton.Name = "CompositeToolStripButton"
        '
        'WorkToolStrip
        '
        Me.WorkToolStrip.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.WorkToolStrip, "WorkToolStrip")
        Me.WorkToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ConditionOfEquilibriumToolStripButton, Me.ToolStripSeparator2, Me.DistributedLoadToolStripButton, Me.PointLoadToolStripButton, Me.ToolStripSeparator4, Me.VzToolStripButton, Me.MToolStripButton, Me.DeformationToolStripButton, Me.LoadCasesToolStripButton, Me.CombinationsToolStripButton, Me.ExtremeToolStripButton, Me.MinMaxToolStripSeparator, Me.MaxToolStripButton, Me.MinToolStripButton, Me.NumberToolStripSeparator, Me.NumberToolStripComboBox, Me.ToolStripButton1})
        Me.WorkToolStrip.Name = "WorkToolStrip"
        '
        'ConditionOfEquilibriumToolStripButton
        '
        Me.ConditionOfEquilibriumToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ConditionOfEquilibriumToolStripButton, "ConditionOfEquilibriumToolStripButton")
        Me.ConditionOfEquilibriumToolStripButton.Name = "ConditionOfEquilibriumToolStripButton"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        '
        'DistributedLoadToolStripButton
        '
        Me.DistributedLoadToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.DistributedLoadToolStripButton, "DistributedLoadToolStripButton")
        Me.DistributedLoadToolStripButton.Name = "DistributedLoadToolStripButton"
        '
        'PointLoadToolStripButton
        '
        Me.PointLoadToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.PointLoadToolStripButton, "PointLoadToolStripButton")
        Me.PointLoadToolStripButton.Name = "PointLoadToolStripButton"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        resources.ApplyResources(Me.ToolStripSeparator4, "ToolStripSeparator4")
        '
        'VzToolStripButton
        '
        Me.VzToolStripButton.CheckOnClick = True
        Me.VzToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.VzToolStripButton, "VzToolStripButton")
        Me.VzToolStripButton.Name = "VzToolStripButton"
        '
        'MToolStripButton
        '
        Me.MToolStripButton.CheckOnClick = True
        Me.MToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.MToolStripButton, "MToolStripButton")
        Me.MToolStripButton.Name = "MToolStripButton"
        '
        'DeformationToolStripButton
        '
        Me.DeformationToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.DeformationToolStripButton, "DeformationToolStripButton")
        Me.DeformationToolStripButton.Name = "DeformationToolStripButton"
        '
        'LoadCasesToolStripButton
        '
        Me.LoadCasesToolStripButton.CheckOnClick = True
        Me.LoadCasesToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.LoadCasesToolStripButton, "LoadCasesToolStripButton")
        Me.LoadCasesToolStripButton.Name = "LoadCasesToolStripButton"
        '
        'CombinationsToolStripButton
        '
        Me.CombinationsToolStripButton.CheckOnClick = True
        Me.CombinationsToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.CombinationsToolStripButton, "CombinationsToolStripButton")
        Me.CombinationsToolStripButton.Name = "CombinationsToolStripButton"
        '
        'ExtremeToolStripButton
        '
        Me.ExtremeToolStripButton.CheckOnClick = True
        Me.ExtremeToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ExtremeToolStripButton, "ExtremeToolStripButton")
        Me.ExtremeToolStripButton.Name = "ExtremeToolStripButton"
        '
        'MinMaxToolStripSeparator
        '
        Me.MinMaxToolStripSeparator.Name = "MinMaxToolStripSeparator"
        resources.ApplyResources(Me.MinMaxToolStripSeparator, "MinMaxToolStripSeparator")
        '
        'MaxToolStripButton
        '
        Me.MaxToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.MaxToolStripButton, "MaxToolStripButton")
        Me.MaxToolStripButton.Name = "MaxToolStripButton"
        '
        'MinToolStripButton
        '
        Me.MinToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.MinToolStripButton, "MinToolStripButton")
        Me.MinToolStripButton.Name = "MinToolStripButton"
        '
        'NumberToolStripSeparator
        '
        Me.NumberToolStripSeparator.Name = "NumberToolStripSeparator"
        resources.ApplyResources(Me.NumberToolStripSeparator, "NumberToolStripSeparator")
        '
        'NumberToolStripComboBox
        '
        Me.NumberToolStripComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.NumberToolStripComboBox, "NumberToolStripComboBox")
        Me.NumberToolStripComboBox.Name = "NumberToolStripComboBox"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton1, "ToolStripButton1")
        Me.ToolStripButton1.Name = "ToolStripButton1"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        resources.ApplyResources(Me.ToolStripSeparator3, "ToolStripSeparator3")
        '
        'WorkToolStrip2
        '
        resources.ApplyResources(Me.WorkToolStrip2, "WorkToolStrip2")
        Me.WorkToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator5, Me.FElementsVisibleToolStripButton, Me.FElementsMarkingVisibleToolStripButton, Me.ToolStripSeparator6, Me.FENodesVisibleToolStripButton, Me.FENodesMarkingVisibleToolStripButton, Me.DefomationValuesVisibilitySeparator, Me.DefomationValuesVisibilityToolStripButton, Me.ToolStripSeparator8, Me.UnitVisibleToolStripButton})
        Me.WorkToolStrip2.Name = "WorkToolStrip2"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        resources.ApplyResources(Me.ToolStripSeparator5, "ToolStripSeparator5")
        '
        'FElementsVisibleToolStripButton
        '
        Me.FElementsVisibleToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.FElementsVisibleToolStripButton, "FElementsVisibleToolStripButton")
        Me.FElementsVisibleToolStripButton.Name = "FElementsVisibleToolStripButton"
        '
        'FElementsMarkingVisibleToolStripButton
        '
        Me.FElementsMarkingVisibleToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.FElementsMarkingVisibleToolStripButton, "FElementsMarkingVisibleToolStripButton")
        Me.FElementsMarkingVisibleToolStripButton.Name = "FElementsMarkingVisibleToolStripButton"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        resources.ApplyResources(Me.ToolStripSeparator6, "ToolStripSeparator6")
        '
        'FENodesVisibleToolStripButton
        '
        Me.FENodesVisibleToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.FENodesVisibleToolStripButton, "FENodesVisibleToolStripButton")
        Me.FENodesVisibleToolStripButton.Name = "FENodesVisibleToolStripButton"
        '
        'FENodesMarkingVisibleToolStripButton
        '
        Me.FENodesMarkingVisibleToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.FENodesMarkingVisibleToolStripButton, "FENodesMarkingVisibleToolStripButton")
        Me.FENodesMarkingVisibleToolStripButton.Name = "FENodesMarkingVisibleToolStripButton"
        '
        'DefomationValuesVisibilitySeparator
        '
        Me.DefomationValuesVisibilitySeparator.Name = "DefomationValuesVisibilitySeparator"
        resources.ApplyResources(Me.DefomationValuesVisibilitySeparator, "DefomationValuesVisibilitySeparator")
        '
        'DefomationValuesVisibilityToolStripButton
        '
        Me.DefomationValuesVisibilityToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.DefomationValuesVisibilityToolStripButton, "DefomationValuesVisibilityToolStripButton")
        Me.DefomationValuesVisibilityToolStripButton.Name = "DefomationValuesVisibilityToolStripButton"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        resources.ApplyResources(Me.ToolStripSeparator8, "ToolStripSeparator8")
        '
        'UnitVisibleToolStripButton
        '
        Me.UnitVisibleToolStripButton.CheckOnClick = True
        Me.UnitVisibleToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.UnitVisibleToolStripButton, "UnitVisibleToolStripButton")
        Me.UnitVisibleToolStripButton.Name = "UnitVisibleToolStripButton"
        '
        'MeasureContextMenuStrip
        '
        Me.MeasureContextMenuStrip.Name = "MeasureContextMenuStrip"
        resources.ApplyResources(Me.MeasureContextMenuStrip, "MeasureContextMenuStrip")
        '
        'ViewFEM
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.WorkToolStrip2)
        Me.Controls.Add(Me.WorkToolStrip)
        Me.Controls.Add(Me.DebugToolStrip)
        Me.Name = "ViewFEM"
        Me.Controls.SetChildIndex(Me.ToolStripContainer1, 0)
        Me.Controls.SetChildIndex(Me.DebugToolStrip, 0)
        Me.Controls.SetChildIndex(Me.WorkToolStrip, 0)
        Me.Controls.SetChildIndex(Me.WorkToolStrip2, 0)
        Me.ToolStripContainer1.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer1.ResumeLayout(False)
        Me.ToolStripContainer1.PerformLayout()
        CType(Me.ViewBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DebugToolStrip.ResumeLayout(False)
        Me.DebugToolStrip.PerformLayout()
        Me.WorkToolStrip.ResumeLayout(False)
        Me.WorkToolStrip.PerformLayout()
        Me.WorkToolStrip2.ResumeLayout(False)
        Me.WorkToolStrip2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents DebugToolStrip As ToolStrip
    Friend WithEvents CompositeToolStripButton As ToolStripButton
    Friend WithEvents ToolStripLabel1 As ToolStripLabel
    Friend WithEvents BearingToolStripButton As ToolStripButton
    Friend WithEvents DeformationDebugToolStripButton As ToolStripButton
    Friend WithEvents ConditionOfEquilibriumDebugToolStripButton As ToolStripButton
    Friend WithEvents SupportReactionToolStripButton As ToolStripButton
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents FemSettingToolStripButton As ToolStripButton
    Friend WithEvents WorkToolStrip As ToolStrip
    Friend WithEvents WorkToolStrip2 As ToolStrip
    Friend WithEvents VzToolStripButton As ToolStripButton
    Friend WithEvents MToolStripButton As ToolStripButton
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents ConditionOfEquilibriumToolStripButton As ToolStripButton
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents LoadCasesToolStripButton As ToolStripButton
    Friend WithEvents CombinationsToolStripButton As ToolStripButton
    Friend WithEvents ExtremeToolStripButton As ToolStripButton
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents PointLoadToolStripButton As ToolStripButton
    Friend WithEvents DistributedLoadToolStripButton As ToolStripButton
    Friend WithEvents MaxToolStripButton As ToolStripButton
    Friend WithEvents MinToolStripButton As ToolStripButton
    Friend WithEvents MinMaxToolStripSeparator As ToolStripSeparator
    Friend WithEvents NumberToolStripSeparator As ToolStripSeparator
    Friend WithEvents NumberToolStripComboBox As ToolStripComboBox
    Friend WithEvents MeasureContextMenuStrip As ContextMenuStrip
    Friend WithEvents ToolStripSeparator5 As ToolStripSeparator
    Friend WithEvents UnitVisibleToolStripButton As ToolStripButton
    Friend WithEvents FElementsVisibleToolStripButton As ToolStripButton
    Friend WithEvents FElementsMarkingVisibleToolStripButton As ToolStripButton
    Friend WithEvents ToolStripSeparator6 As ToolStripSeparator
    Friend WithEvents FENodesVisibleToolStripButton As ToolStripButton
    Friend WithEvents FENodesMarkingVisibleToolStripButton As ToolStripButton
    Friend WithEvents DefomationValuesVisibilitySeparator As ToolStripSeparator
    Friend WithEvents DeformationToolStripButton As ToolStripButton
    Friend WithEvents DefomationValuesVisibilityToolStripButton As ToolStripButton
    Friend WithEvents ToolStripSeparator8 As ToolStripSeparator
    Friend WithEvents ToolStripButton1 As ToolStripButton
End Class
