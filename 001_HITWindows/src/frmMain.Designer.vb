<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SlabLinearUnitToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.MainLinearUnitToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.DesinCodeToolStripStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.ProjectManagementPanel = New System.Windows.Forms.Panel()
        Me.ProjectManagementCloseLabel = New SellaVia.Windows.CloseLabel(Me.components)
        Me.ViewsToolStrip = New System.Windows.Forms.ToolStrip()
        Me.ViewEditToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ViewFEMToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.PrintSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PreViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResultprintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PartlistPrintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.CloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProjectExplorerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ChartsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditProjectdataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditPositionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ResultsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.PartsListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TenderSpecificationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RegistrationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpIndexToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpContentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.ContactToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EMailToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WebToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpdateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.InfoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MainToolStrip = New System.Windows.Forms.ToolStrip()
        Me.NewToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.OpenToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.SaveToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.PrintToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.PreViewToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.PartListToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.TenderSpecificationToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.HilfeToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripPlusCheckBox = New HIT.Windows.ToolStripCheckBox()
        Me.ToolStripPlusButton = New System.Windows.Forms.ToolStripButton()
        Me.GeomtrieCaseToolStrip = New System.Windows.Forms.ToolStrip()
        Me.Case11ToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.Case12ToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.Case2ToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.Case3ToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.Case4ToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.Case5ToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.Case6ToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.Case7ToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ProjectTreeViewImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ProjectToolBarImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.GeometryCaseImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.LinearMeasureContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.PrintExportToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripContainer1.BottomToolStripPanel.SuspendLayout()
        Me.ToolStripContainer1.ContentPanel.SuspendLayout()
        Me.ToolStripContainer1.TopToolStripPanel.SuspendLayout()
        Me.ToolStripContainer1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.ViewsToolStrip.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.MainToolStrip.SuspendLayout()
        Me.GeomtrieCaseToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStripContainer1
        '
        '
        'ToolStripContainer1.BottomToolStripPanel
        '
        Me.ToolStripContainer1.BottomToolStripPanel.Controls.Add(Me.StatusStrip1)
        '
        'ToolStripContainer1.ContentPanel
        '
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.SplitContainer1)
        resources.ApplyResources(Me.ToolStripContainer1.ContentPanel, "ToolStripContainer1.ContentPanel")
        resources.ApplyResources(Me.ToolStripContainer1, "ToolStripContainer1")
        Me.ToolStripContainer1.Name = "ToolStripContainer1"
        '
        'ToolStripContainer1.TopToolStripPanel
        '
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.ViewsToolStrip)
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.MenuStrip1)
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.MainToolStrip)
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.GeomtrieCaseToolStrip)
        '
        'StatusStrip1
        '
        resources.ApplyResources(Me.StatusStrip1, "StatusStrip1")
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripProgressBar1, Me.ToolStripStatusLabel1, Me.SlabLinearUnitToolStripStatusLabel, Me.MainLinearUnitToolStripStatusLabel, Me.DesinCodeToolStripStatus})
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.ShowItemToolTips = True
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        resources.ApplyResources(Me.ToolStripProgressBar1, "ToolStripProgressBar1")
        '
        'ToolStripStatusLabel1
        '
        resources.ApplyResources(Me.ToolStripStatusLabel1, "ToolStripStatusLabel1")
        Me.ToolStripStatusLabel1.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.ToolStripStatusLabel1.BorderStyle = System.Windows.Forms.Border3DStyle.Etched
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Spring = True
        '
        'SlabLinearUnitToolStripStatusLabel
        '
        resources.ApplyResources(Me.SlabLinearUnitToolStripStatusLabel, "SlabLinearUnitToolStripStatusLabel")
        Me.SlabLinearUnitToolStripStatusLabel.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.SlabLinearUnitToolStripStatusLabel.BorderStyle = System.Windows.Forms.Border3DStyle.Etched
        Me.SlabLinearUnitToolStripStatusLabel.Name = "SlabLinearUnitToolStripStatusLabel"
        '
        'MainLinearUnitToolStripStatusLabel
        '
        resources.ApplyResources(Me.MainLinearUnitToolStripStatusLabel, "MainLinearUnitToolStripStatusLabel")
        Me.MainLinearUnitToolStripStatusLabel.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.MainLinearUnitToolStripStatusLabel.BorderStyle = System.Windows.Forms.Border3DStyle.Etched
        Me.MainLinearUnitToolStripStatusLabel.Name = "MainLinearUnitToolStripStatusLabel"
        '
        'DesinCodeToolStripStatus
        '
        resources.ApplyResources(Me.DesinCodeToolStripStatus, "DesinCodeToolStripStatus")
        Me.DesinCodeToolStripStatus.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.DesinCodeToolStripStatus.BorderStyle = System.Windows.Forms.Border3DStyle.Etched
        Me.DesinCodeToolStripStatus.Name = "DesinCodeToolStripStatus"
        '
        'SplitContainer1
        '
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.ProjectManagementPanel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ProjectManagementCloseLabel)
        '
        'ProjectManagementPanel
        '
        resources.ApplyResources(Me.ProjectManagementPanel, "ProjectManagementPanel")
        Me.ProjectManagementPanel.Name = "ProjectManagementPanel"
        '
        'ProjectManagementCloseLabel
        '
        Me.ProjectManagementCloseLabel.Active = True
        Me.ProjectManagementCloseLabel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.ProjectManagementCloseLabel.CloseButtonCrossSize = New System.Drawing.Size(6, 6)
        Me.ProjectManagementCloseLabel.CloseButtonSize = New System.Drawing.Size(12, 12)
        resources.ApplyResources(Me.ProjectManagementCloseLabel, "ProjectManagementCloseLabel")
        Me.ProjectManagementCloseLabel.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.ProjectManagementCloseLabel.Name = "ProjectManagementCloseLabel"
        '
        'ViewsToolStrip
        '
        resources.ApplyResources(Me.ViewsToolStrip, "ViewsToolStrip")
        Me.ViewsToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ViewEditToolStripButton, Me.ViewFEMToolStripButton})
        Me.ViewsToolStrip.Name = "ViewsToolStrip"
        '
        'ViewEditToolStripButton
        '
        Me.ViewEditToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ViewEditToolStripButton, "ViewEditToolStripButton")
        Me.ViewEditToolStripButton.Name = "ViewEditToolStripButton"
        '
        'ViewFEMToolStripButton
        '
        Me.ViewFEMToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ViewFEMToolStripButton, "ViewFEMToolStripButton")
        Me.ViewFEMToolStripButton.Name = "ViewFEMToolStripButton"
        '
        'MenuStrip1
        '
        resources.ApplyResources(Me.MenuStrip1, "MenuStrip1")
        Me.MenuStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Visible
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ViewToolStripMenuItem, Me.ProjectToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Name = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripMenuItem, Me.OpenToolStripMenuItem, Me.SaveToolStripMenuItem, Me.SaveAsToolStripMenuItem, Me.ToolStripSeparator1, Me.PrintSettingsToolStripMenuItem, Me.PreViewToolStripMenuItem, Me.PrintToolStripMenuItem, Me.ToolStripSeparator2, Me.CloseToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        resources.ApplyResources(Me.FileToolStripMenuItem, "FileToolStripMenuItem")
        '
        'NewToolStripMenuItem
        '
        resources.ApplyResources(Me.NewToolStripMenuItem, "NewToolStripMenuItem")
        Me.NewToolStripMenuItem.Name = "NewToolStripMenuItem"
        '
        'OpenToolStripMenuItem
        '
        resources.ApplyResources(Me.OpenToolStripMenuItem, "OpenToolStripMenuItem")
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        '
        'SaveToolStripMenuItem
        '
        resources.ApplyResources(Me.SaveToolStripMenuItem, "SaveToolStripMenuItem")
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        resources.ApplyResources(Me.SaveAsToolStripMenuItem, "SaveAsToolStripMenuItem")
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'PrintSettingsToolStripMenuItem
        '
        Me.PrintSettingsToolStripMenuItem.Name = "PrintSettingsToolStripMenuItem"
        resources.ApplyResources(Me.PrintSettingsToolStripMenuItem, "PrintSettingsToolStripMenuItem")
        '
        'PreViewToolStripMenuItem
        '
        resources.ApplyResources(Me.PreViewToolStripMenuItem, "PreViewToolStripMenuItem")
        Me.PreViewToolStripMenuItem.Name = "PreViewToolStripMenuItem"
        '
        'PrintToolStripMenuItem
        '
        Me.PrintToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ResultprintToolStripMenuItem, Me.PartlistPrintToolStripMenuItem})
        resources.ApplyResources(Me.PrintToolStripMenuItem, "PrintToolStripMenuItem")
        Me.PrintToolStripMenuItem.Name = "PrintToolStripMenuItem"
        '
        'ResultprintToolStripMenuItem
        '
        Me.ResultprintToolStripMenuItem.Name = "ResultprintToolStripMenuItem"
        resources.ApplyResources(Me.ResultprintToolStripMenuItem, "ResultprintToolStripMenuItem")
        '
        'PartlistPrintToolStripMenuItem
        '
        Me.PartlistPrintToolStripMenuItem.Name = "PartlistPrintToolStripMenuItem"
        resources.ApplyResources(Me.PartlistPrintToolStripMenuItem, "PartlistPrintToolStripMenuItem")
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        '
        'CloseToolStripMenuItem
        '
        Me.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem"
        resources.ApplyResources(Me.CloseToolStripMenuItem, "CloseToolStripMenuItem")
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ProjectExplorerToolStripMenuItem, Me.ToolStripSeparator4, Me.ChartsToolStripMenuItem})
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        resources.ApplyResources(Me.ViewToolStripMenuItem, "ViewToolStripMenuItem")
        '
        'ProjectExplorerToolStripMenuItem
        '
        Me.ProjectExplorerToolStripMenuItem.Name = "ProjectExplorerToolStripMenuItem"
        resources.ApplyResources(Me.ProjectExplorerToolStripMenuItem, "ProjectExplorerToolStripMenuItem")
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        resources.ApplyResources(Me.ToolStripSeparator4, "ToolStripSeparator4")
        '
        'ChartsToolStripMenuItem
        '
        resources.ApplyResources(Me.ChartsToolStripMenuItem, "ChartsToolStripMenuItem")
        Me.ChartsToolStripMenuItem.Name = "ChartsToolStripMenuItem"
        '
        'ProjectToolStripMenuItem
        '
        Me.ProjectToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditProjectdataToolStripMenuItem, Me.EditPositionToolStripMenuItem, Me.ToolStripSeparator5, Me.ResultsToolStripMenuItem, Me.ToolStripSeparator6, Me.PartsListToolStripMenuItem, Me.TenderSpecificationToolStripMenuItem})
        Me.ProjectToolStripMenuItem.Name = "ProjectToolStripMenuItem"
        resources.ApplyResources(Me.ProjectToolStripMenuItem, "ProjectToolStripMenuItem")
        '
        'EditProjectdataToolStripMenuItem
        '
        Me.EditProjectdataToolStripMenuItem.Name = "EditProjectdataToolStripMenuItem"
        resources.ApplyResources(Me.EditProjectdataToolStripMenuItem, "EditProjectdataToolStripMenuItem")
        '
        'EditPositionToolStripMenuItem
        '
        Me.EditPositionToolStripMenuItem.Name = "EditPositionToolStripMenuItem"
        resources.ApplyResources(Me.EditPositionToolStripMenuItem, "EditPositionToolStripMenuItem")
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        resources.ApplyResources(Me.ToolStripSeparator5, "ToolStripSeparator5")
        '
        'ResultsToolStripMenuItem
        '
        Me.ResultsToolStripMenuItem.Name = "ResultsToolStripMenuItem"
        resources.ApplyResources(Me.ResultsToolStripMenuItem, "ResultsToolStripMenuItem")
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        resources.ApplyResources(Me.ToolStripSeparator6, "ToolStripSeparator6")
        '
        'PartsListToolStripMenuItem
        '
        resources.ApplyResources(Me.PartsListToolStripMenuItem, "PartsListToolStripMenuItem")
        Me.PartsListToolStripMenuItem.Name = "PartsListToolStripMenuItem"
        '
        'TenderSpecificationToolStripMenuItem
        '
        resources.ApplyResources(Me.TenderSpecificationToolStripMenuItem, "TenderSpecificationToolStripMenuItem")
        Me.TenderSpecificationToolStripMenuItem.Name = "TenderSpecificationToolStripMenuItem"
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RegistrationToolStripMenuItem, Me.ToolStripSeparator7, Me.OptionsToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        resources.ApplyResources(Me.ToolsToolStripMenuItem, "ToolsToolStripMenuItem")
        '
        'RegistrationToolStripMenuItem
        '
        Me.RegistrationToolStripMenuItem.Name = "RegistrationToolStripMenuItem"
        resources.ApplyResources(Me.RegistrationToolStripMenuItem, "RegistrationToolStripMenuItem")
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        resources.ApplyResources(Me.ToolStripSeparator7, "ToolStripSeparator7")
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        resources.ApplyResources(Me.OptionsToolStripMenuItem, "OptionsToolStripMenuItem")
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpIndexToolStripMenuItem, Me.HelpContentToolStripMenuItem, Me.ToolStripSeparator8, Me.ContactToolStripMenuItem, Me.EMailToolStripMenuItem, Me.WebToolStripMenuItem, Me.UpdateToolStripMenuItem, Me.ToolStripSeparator9, Me.InfoToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        resources.ApplyResources(Me.HelpToolStripMenuItem, "HelpToolStripMenuItem")
        '
        'HelpIndexToolStripMenuItem
        '
        resources.ApplyResources(Me.HelpIndexToolStripMenuItem, "HelpIndexToolStripMenuItem")
        Me.HelpIndexToolStripMenuItem.Name = "HelpIndexToolStripMenuItem"
        '
        'HelpContentToolStripMenuItem
        '
        Me.HelpContentToolStripMenuItem.Name = "HelpContentToolStripMenuItem"
        resources.ApplyResources(Me.HelpContentToolStripMenuItem, "HelpContentToolStripMenuItem")
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        resources.ApplyResources(Me.ToolStripSeparator8, "ToolStripSeparator8")
        '
        'ContactToolStripMenuItem
        '
        Me.ContactToolStripMenuItem.Name = "ContactToolStripMenuItem"
        resources.ApplyResources(Me.ContactToolStripMenuItem, "ContactToolStripMenuItem")
        '
        'EMailToolStripMenuItem
        '
        resources.ApplyResources(Me.EMailToolStripMenuItem, "EMailToolStripMenuItem")
        Me.EMailToolStripMenuItem.Name = "EMailToolStripMenuItem"
        '
        'WebToolStripMenuItem
        '
        resources.ApplyResources(Me.WebToolStripMenuItem, "WebToolStripMenuItem")
        Me.WebToolStripMenuItem.Name = "WebToolStripMenuItem"
        '
        'UpdateToolStripMenuItem
        '
        Me.UpdateToolStripMenuItem.Name = "UpdateToolStripMenuItem"
        resources.ApplyResources(Me.UpdateToolStripMenuItem, "UpdateToolStripMenuItem")
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        resources.ApplyResources(Me.ToolStripSeparator9, "ToolStripSeparator9")
        '
        'InfoToolStripMenuItem
        '
        Me.InfoToolStripMenuItem.Name = "InfoToolStripMenuItem"
        resources.ApplyResources(Me.InfoToolStripMenuItem, "InfoToolStripMenuItem")
        '
        'MainToolStrip
        '
        resources.ApplyResources(Me.MainToolStrip, "MainToolStrip")
        Me.MainToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripButton, Me.OpenToolStripButton, Me.SaveToolStripButton, Me.toolStripSeparator, Me.PrintToolStripButton, Me.PreViewToolStripButton, Me.PrintExportToolStripButton, Me.PartListToolStripButton, Me.TenderSpecificationToolStripButton, Me.toolStripSeparator3, Me.HilfeToolStripButton, Me.ToolStripSeparator10, Me.ToolStripPlusCheckBox, Me.ToolStripPlusButton})
        Me.MainToolStrip.Name = "MainToolStrip"
        '
        'NewToolStripButton
        '
        Me.NewToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.NewToolStripButton, "NewToolStripButton")
        Me.NewToolStripButton.Name = "NewToolStripButton"
        '
        'OpenToolStripButton
        '
        Me.OpenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.OpenToolStripButton, "OpenToolStripButton")
        Me.OpenToolStripButton.Name = "OpenToolStripButton"
        '
        'SaveToolStripButton
        '
        Me.SaveToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.SaveToolStripButton, "SaveToolStripButton")
        Me.SaveToolStripButton.Name = "SaveToolStripButton"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        resources.ApplyResources(Me.toolStripSeparator, "toolStripSeparator")
        '
        'PrintToolStripButton
        '
        Me.PrintToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.PrintToolStripButton, "PrintToolStripButton")
        Me.PrintToolStripButton.Name = "PrintToolStripButton"
        '
        'PreViewToolStripButton
        '
        Me.PreViewToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.PreViewToolStripButton, "PreViewToolStripButton")
        Me.PreViewToolStripButton.Name = "PreViewToolStripButton"
        '
        'PartListToolStripButton
        '
        Me.PartListToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.PartListToolStripButton, "PartListToolStripButton")
        Me.PartListToolStripButton.Name = "PartListToolStripButton"
        '
        'TenderSpecificationToolStripButton
        '
        Me.TenderSpecificationToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.TenderSpecificationToolStripButton, "TenderSpecificationToolStripButton")
        Me.TenderSpecificationToolStripButton.Name = "TenderSpecificationToolStripButton"
        '
        'toolStripSeparator3
        '
        Me.toolStripSeparator3.Name = "toolStripSeparator3"
        resources.ApplyResources(Me.toolStripSeparator3, "toolStripSeparator3")
        '
        'HilfeToolStripButton
        '
        Me.HilfeToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.HilfeToolStripButton, "HilfeToolStripButton")
        Me.HilfeToolStripButton.Name = "HilfeToolStripButton"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        resources.ApplyResources(Me.ToolStripSeparator10, "ToolStripSeparator10")
        '
        'ToolStripPlusCheckBox
        '
        Me.ToolStripPlusCheckBox.Checked = False
        Me.ToolStripPlusCheckBox.Name = "ToolStripPlusCheckBox"
        resources.ApplyResources(Me.ToolStripPlusCheckBox, "ToolStripPlusCheckBox")
        '
        'ToolStripPlusButton
        '
        Me.ToolStripPlusButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        resources.ApplyResources(Me.ToolStripPlusButton, "ToolStripPlusButton")
        Me.ToolStripPlusButton.Name = "ToolStripPlusButton"
        '
        'GeomtrieCaseToolStrip
        '
        resources.ApplyResources(Me.GeomtrieCaseToolStrip, "GeomtrieCaseToolStrip")
        Me.GeomtrieCaseToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Case11ToolStripButton, Me.Case12ToolStripButton, Me.Case2ToolStripButton, Me.Case3ToolStripButton, Me.Case4ToolStripButton, Me.Case5ToolStripButton, Me.Case6ToolStripButton, Me.Case7ToolStripButton})
        Me.GeomtrieCaseToolStrip.Name = "GeomtrieCaseToolStrip"
        '
        'Case11ToolStripButton
        '
        Me.Case11ToolStripButton.CheckOnClick = True
        resources.ApplyResources(Me.Case11ToolStripButton, "Case11ToolStripButton")
        Me.Case11ToolStripButton.Name = "Case11ToolStripButton"
        '
        'Case12ToolStripButton
        '
        Me.Case12ToolStripButton.CheckOnClick = True
        resources.ApplyResources(Me.Case12ToolStripButton, "Case12ToolStripButton")
        Me.Case12ToolStripButton.Name = "Case12ToolStripButton"
        '
        'Case2ToolStripButton
        '
        Me.Case2ToolStripButton.CheckOnClick = True
        resources.ApplyResources(Me.Case2ToolStripButton, "Case2ToolStripButton")
        Me.Case2ToolStripButton.Name = "Case2ToolStripButton"
        '
        'Case3ToolStripButton
        '
        Me.Case3ToolStripButton.CheckOnClick = True
        resources.ApplyResources(Me.Case3ToolStripButton, "Case3ToolStripButton")
        Me.Case3ToolStripButton.Name = "Case3ToolStripButton"
        '
        'Case4ToolStripButton
        '
        Me.Case4ToolStripButton.CheckOnClick = True
        resources.ApplyResources(Me.Case4ToolStripButton, "Case4ToolStripButton")
        Me.Case4ToolStripButton.Name = "Case4ToolStripButton"
        '
        'Case5ToolStripButton
        '
        Me.Case5ToolStripButton.CheckOnClick = True
        resources.ApplyResources(Me.Case5ToolStripButton, "Case5ToolStripButton")
        Me.Case5ToolStripButton.Name = "Case5ToolStripButton"
        '
        'Case6ToolStripButton
        '
        Me.Case6ToolStripButton.CheckOnClick = True
        resources.ApplyResources(Me.Case6ToolStripButton, "Case6ToolStripButton")
        Me.Case6ToolStripButton.Name = "Case6ToolStripButton"
        '
        'Case7ToolStripButton
        '
        Me.Case7ToolStripButton.CheckOnClick = True
        resources.ApplyResources(Me.Case7ToolStripButton, "Case7ToolStripButton")
        Me.Case7ToolStripButton.Name = "Case7ToolStripButton"
        '
        'ProjectTreeViewImageList
        '
        Me.ProjectTreeViewImageList.ImageStream = CType(resources.GetObject("ProjectTreeViewImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ProjectTreeViewImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ProjectTreeViewImageList.Images.SetKeyName(0, "FolderClosed.png")
        Me.ProjectTreeViewImageList.Images.SetKeyName(1, "")
        Me.ProjectTreeViewImageList.Images.SetKeyName(2, "")
        Me.ProjectTreeViewImageList.Images.SetKeyName(3, "Component no active.ico")
        Me.ProjectTreeViewImageList.Images.SetKeyName(4, "Component active.ico")
        Me.ProjectTreeViewImageList.Images.SetKeyName(5, "HIT no active.ico")
        Me.ProjectTreeViewImageList.Images.SetKeyName(6, "HIT active.ico")
        '
        'ProjectToolBarImageList
        '
        Me.ProjectToolBarImageList.ImageStream = CType(resources.GetObject("ProjectToolBarImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ProjectToolBarImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ProjectToolBarImageList.Images.SetKeyName(0, "Component new.ico")
        Me.ProjectToolBarImageList.Images.SetKeyName(1, "HIT new.ico")
        Me.ProjectToolBarImageList.Images.SetKeyName(2, "")
        Me.ProjectToolBarImageList.Images.SetKeyName(3, "Copy.ico")
        Me.ProjectToolBarImageList.Images.SetKeyName(4, "Insert.ico")
        Me.ProjectToolBarImageList.Images.SetKeyName(5, "Cut.ico")
        Me.ProjectToolBarImageList.Images.SetKeyName(6, "")
        '
        'GeometryCaseImageList
        '
        Me.GeometryCaseImageList.ImageStream = CType(resources.GetObject("GeometryCaseImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.GeometryCaseImageList.TransparentColor = System.Drawing.Color.Magenta
        Me.GeometryCaseImageList.Images.SetKeyName(0, "Case11.png")
        Me.GeometryCaseImageList.Images.SetKeyName(1, "Case12.png")
        Me.GeometryCaseImageList.Images.SetKeyName(2, "Case2.png")
        Me.GeometryCaseImageList.Images.SetKeyName(3, "Case3.png")
        Me.GeometryCaseImageList.Images.SetKeyName(4, "Case4.png")
        Me.GeometryCaseImageList.Images.SetKeyName(5, "Case5.png")
        Me.GeometryCaseImageList.Images.SetKeyName(6, "Case6.png")
        Me.GeometryCaseImageList.Images.SetKeyName(7, "Case7.png")
        '
        'LinearMeasureContextMenuStrip
        '
        Me.LinearMeasureContextMenuStrip.Name = "LinearMeasrureContextMenuStrip"
        resources.ApplyResources(Me.LinearMeasureContextMenuStrip, "LinearMeasureContextMenuStrip")
        '
        'PrintExportToolStripButton
        '
        Me.PrintExportToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.PrintExportToolStripButton, "PrintExportToolStripButton")
        Me.PrintExportToolStripButton.Name = "PrintExportToolStripButton"
        '
        'frmMain
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ToolStripContainer1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmMain"
        Me.ToolStripContainer1.BottomToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer1.BottomToolStripPanel.PerformLayout()
        Me.ToolStripContainer1.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.PerformLayout()
        Me.ToolStripContainer1.ResumeLayout(False)
        Me.ToolStripContainer1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ViewsToolStrip.ResumeLayout(False)
        Me.ViewsToolStrip.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.MainToolStrip.ResumeLayout(False)
        Me.MainToolStrip.PerformLayout()
        Me.GeomtrieCaseToolStrip.ResumeLayout(False)
        Me.GeomtrieCaseToolStrip.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolStripContainer1 As System.Windows.Forms.ToolStripContainer
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PrintSettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CloseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents MainToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents NewToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents OpenToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents SaveToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrintToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PreViewToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents HilfeToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents GeomtrieCaseToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents Case12ToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents Case11ToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents Case2ToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents Case3ToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents Case4ToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents Case5ToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents Case6ToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents Case7ToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents ProjectManagementCloseLabel As SellaVia.Windows.CloseLabel
    Friend WithEvents ProjectManagementPanel As System.Windows.Forms.Panel
    Friend WithEvents ProjectTreeViewImageList As System.Windows.Forms.ImageList
    Friend WithEvents ProjectToolBarImageList As System.Windows.Forms.ImageList
    Friend WithEvents ProjectExplorerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GeometryCaseImageList As System.Windows.Forms.ImageList
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents DesinCodeToolStripStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents MainLinearUnitToolStripStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SlabLinearUnitToolStripStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents LinearMeasureContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ViewsToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents ViewFEMToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ViewEditToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents PreViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PartListToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ResultprintToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PartlistPrintToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ChartsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ProjectToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditProjectdataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditPositionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ResultsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PartsListToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RegistrationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpIndexToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpContentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ContactToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InfoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EMailToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WebToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TenderSpecificationToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents TenderSpecificationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UpdateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripPlusCheckBox As ToolStripCheckBox
    Friend WithEvents ToolStripPlusButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrintExportToolStripButton As System.Windows.Forms.ToolStripButton

End Class
