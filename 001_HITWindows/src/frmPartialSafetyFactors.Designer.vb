<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPartialSafetyFactors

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPartialSafetyFactors))
        Me.Label9 = New System.Windows.Forms.Label()
        Me.NLHIT22PSFPanel = New System.Windows.Forms.Panel()
        Me.GrowLabel2 = New SellaVia.Windows.GrowLabel()
        Me.GrowLabel1 = New SellaVia.Windows.GrowLabel()
        Me.psiNLNumEditNL2 = New SellaVia.Windows.NumEditNL()
        Me.mfNLNumEditNL2 = New SellaVia.Windows.NumEditNL()
        Me.IndexLabel2 = New SellaVia.Windows.IndexLabel()
        Me.pNLNumEditNL2 = New SellaVia.Windows.NumEditNL()
        Me.IndexLabel3 = New SellaVia.Windows.IndexLabel()
        Me.ggNLNumEditNL2 = New SellaVia.Windows.NumEditNL()
        Me.IndexLabel4 = New SellaVia.Windows.IndexLabel()
        Me.gNLNumEditNL2 = New SellaVia.Windows.NumEditNL()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.PLPSFPanel = New System.Windows.Forms.Panel()
        Me.ExLineLoadsPLIndexLabel = New SellaVia.Windows.IndexLabel()
        Me.ExLineLoadsPLNumEditNL = New SellaVia.Windows.NumEditNL()
        Me.mRPLIndexLabel = New SellaVia.Windows.IndexLabel()
        Me.mRPLNumEditNL = New SellaVia.Windows.NumEditNL()
        Me.pSlabPLIndexLabel = New SellaVia.Windows.IndexLabel()
        Me.pSlabPLNumEditNL = New SellaVia.Windows.NumEditNL()
        Me.BalustradePLIndexLabel = New SellaVia.Windows.IndexLabel()
        Me.BalustradePLNumEditNL = New SellaVia.Windows.NumEditNL()
        Me.CoverPLIndexLabel = New SellaVia.Windows.IndexLabel()
        Me.CoverPLNumEditNL = New SellaVia.Windows.NumEditNL()
        Me.gSlabPLIndexLabel = New SellaVia.Windows.IndexLabel()
        Me.gSlabPLNumEditNL = New SellaVia.Windows.NumEditNL()
        Me.NLPSFPanel = New System.Windows.Forms.Panel()
        Me.mfNLIndexLabel = New SellaVia.Windows.IndexLabel()
        Me.mfNLNumEditNL = New SellaVia.Windows.NumEditNL()
        Me.pNLIndexLabel = New SellaVia.Windows.IndexLabel()
        Me.pNLNumEditNL = New SellaVia.Windows.NumEditNL()
        Me.ggNLIndexLabel = New SellaVia.Windows.IndexLabel()
        Me.ggNLNumEditNL = New SellaVia.Windows.NumEditNL()
        Me.gNLIndexLabel = New SellaVia.Windows.IndexLabel()
        Me.gNLNumEditNL = New SellaVia.Windows.NumEditNL()
        Me.PSFswePanel = New System.Windows.Forms.Panel()
        Me.mueSnowComboBox = New System.Windows.Forms.ComboBox()
        Me.GammaMLabel = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SaftyClassComboBox = New System.Windows.Forms.ComboBox()
        Me.Line3D1 = New SellaVia.Windows.Line3D()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SaftyClassIndexLabel = New SellaVia.Windows.IndexLabel()
        Me.mueSnowIndexLabel = New SellaVia.Windows.IndexLabel()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.PSFTabPage = New System.Windows.Forms.TabPage()
        Me.PSFTabBackgroundPanel = New System.Windows.Forms.Panel()
        Me.PSFContinueButton = New System.Windows.Forms.Button()
        Me.TSFBackButton = New System.Windows.Forms.Button()
        Me.PSFGroupBox = New System.Windows.Forms.GroupBox()
        Me.PSFContainerPanel = New System.Windows.Forms.Panel()
        Me.DefaultPSFPanel = New System.Windows.Forms.Panel()
        Me.Line3D2 = New SellaVia.Windows.Line3D()
        Me.PSFfreeRadioButton = New System.Windows.Forms.RadioButton()
        Me.PSFDefaultRadioButton = New System.Windows.Forms.RadioButton()
        Me.gpPSFPanel = New System.Windows.Forms.Panel()
        Me.pIndexLabel = New SellaVia.Windows.IndexLabel()
        Me.pNumEditNL = New SellaVia.Windows.NumEditNL()
        Me.gIndexLabel = New SellaVia.Windows.IndexLabel()
        Me.gNumEditNL = New SellaVia.Windows.NumEditNL()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.gpsnowPSFPanel = New System.Windows.Forms.Panel()
        Me.IndexLabel6 = New SellaVia.Windows.IndexLabel()
        Me.snowNumEditNL_US = New SellaVia.Windows.NumEditNL()
        Me.IndexLabel1 = New SellaVia.Windows.IndexLabel()
        Me.pNumEditNL_US = New SellaVia.Windows.NumEditNL()
        Me.IndexLabel5 = New SellaVia.Windows.IndexLabel()
        Me.gNumEditNL_US = New SellaVia.Windows.NumEditNL()
        Me.NLHIT22PSFPanel.SuspendLayout()
        Me.PLPSFPanel.SuspendLayout()
        Me.NLPSFPanel.SuspendLayout()
        Me.PSFswePanel.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.PSFTabPage.SuspendLayout()
        Me.PSFTabBackgroundPanel.SuspendLayout()
        Me.PSFGroupBox.SuspendLayout()
        Me.PSFContainerPanel.SuspendLayout()
        Me.DefaultPSFPanel.SuspendLayout()
        Me.gpPSFPanel.SuspendLayout()
        Me.gpsnowPSFPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'NLHIT22PSFPanel
        '
        resources.ApplyResources(Me.NLHIT22PSFPanel, "NLHIT22PSFPanel")
        Me.NLHIT22PSFPanel.Controls.Add(Me.GrowLabel2)
        Me.NLHIT22PSFPanel.Controls.Add(Me.GrowLabel1)
        Me.NLHIT22PSFPanel.Controls.Add(Me.psiNLNumEditNL2)
        Me.NLHIT22PSFPanel.Controls.Add(Me.mfNLNumEditNL2)
        Me.NLHIT22PSFPanel.Controls.Add(Me.IndexLabel2)
        Me.NLHIT22PSFPanel.Controls.Add(Me.pNLNumEditNL2)
        Me.NLHIT22PSFPanel.Controls.Add(Me.IndexLabel3)
        Me.NLHIT22PSFPanel.Controls.Add(Me.ggNLNumEditNL2)
        Me.NLHIT22PSFPanel.Controls.Add(Me.IndexLabel4)
        Me.NLHIT22PSFPanel.Controls.Add(Me.gNLNumEditNL2)
        Me.NLHIT22PSFPanel.Name = "NLHIT22PSFPanel"
        '
        'GrowLabel2
        '
        resources.ApplyResources(Me.GrowLabel2, "GrowLabel2")
        Me.GrowLabel2.Name = "GrowLabel2"
        '
        'GrowLabel1
        '
        resources.ApplyResources(Me.GrowLabel1, "GrowLabel1")
        Me.GrowLabel1.Name = "GrowLabel1"
        '
        'psiNLNumEditNL2
        '
        resources.ApplyResources(Me.psiNLNumEditNL2, "psiNLNumEditNL2")
        Me.psiNLNumEditNL2.Name = "psiNLNumEditNL2"
        Me.psiNLNumEditNL2.Value = 0.0R
        Me.psiNLNumEditNL2.ValueType = SellaVia.Windows.NumEditNL.EditType.Positive
        '
        'mfNLNumEditNL2
        '
        resources.ApplyResources(Me.mfNLNumEditNL2, "mfNLNumEditNL2")
        Me.mfNLNumEditNL2.Name = "mfNLNumEditNL2"
        Me.mfNLNumEditNL2.Value = 0.0R
        Me.mfNLNumEditNL2.ValueType = SellaVia.Windows.NumEditNL.EditType.Positive
        '
        'IndexLabel2
        '
        resources.ApplyResources(Me.IndexLabel2, "IndexLabel2")
        Me.IndexLabel2.BackColor = System.Drawing.Color.Transparent
        Me.IndexLabel2.Name = "IndexLabel2"
        Me.IndexLabel2.TabStop = False
        '
        'pNLNumEditNL2
        '
        resources.ApplyResources(Me.pNLNumEditNL2, "pNLNumEditNL2")
        Me.pNLNumEditNL2.Name = "pNLNumEditNL2"
        Me.pNLNumEditNL2.Value = 0.0R
        Me.pNLNumEditNL2.ValueType = SellaVia.Windows.NumEditNL.EditType.Positive
        '
        'IndexLabel3
        '
        resources.ApplyResources(Me.IndexLabel3, "IndexLabel3")
        Me.IndexLabel3.BackColor = System.Drawing.Color.Transparent
        Me.IndexLabel3.Name = "IndexLabel3"
        Me.IndexLabel3.TabStop = False
        '
        'ggNLNumEditNL2
        '
        resources.ApplyResources(Me.ggNLNumEditNL2, "ggNLNumEditNL2")
        Me.ggNLNumEditNL2.Name = "ggNLNumEditNL2"
        Me.ggNLNumEditNL2.Value = 0.0R
        Me.ggNLNumEditNL2.ValueType = SellaVia.Windows.NumEditNL.EditType.Positive
        '
        'IndexLabel4
        '
        resources.ApplyResources(Me.IndexLabel4, "IndexLabel4")
        Me.IndexLabel4.BackColor = System.Drawing.Color.Transparent
        Me.IndexLabel4.Name = "IndexLabel4"
        Me.IndexLabel4.TabStop = False
        '
        'gNLNumEditNL2
        '
        resources.ApplyResources(Me.gNLNumEditNL2, "gNLNumEditNL2")
        Me.gNLNumEditNL2.Name = "gNLNumEditNL2"
        Me.gNLNumEditNL2.Value = 0.0R
        Me.gNLNumEditNL2.ValueType = SellaVia.Windows.NumEditNL.EditType.Positive
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'PLPSFPanel
        '
        resources.ApplyResources(Me.PLPSFPanel, "PLPSFPanel")
        Me.PLPSFPanel.Controls.Add(Me.ExLineLoadsPLIndexLabel)
        Me.PLPSFPanel.Controls.Add(Me.ExLineLoadsPLNumEditNL)
        Me.PLPSFPanel.Controls.Add(Me.mRPLIndexLabel)
        Me.PLPSFPanel.Controls.Add(Me.mRPLNumEditNL)
        Me.PLPSFPanel.Controls.Add(Me.pSlabPLIndexLabel)
        Me.PLPSFPanel.Controls.Add(Me.pSlabPLNumEditNL)
        Me.PLPSFPanel.Controls.Add(Me.BalustradePLIndexLabel)
        Me.PLPSFPanel.Controls.Add(Me.BalustradePLNumEditNL)
        Me.PLPSFPanel.Controls.Add(Me.CoverPLIndexLabel)
        Me.PLPSFPanel.Controls.Add(Me.CoverPLNumEditNL)
        Me.PLPSFPanel.Controls.Add(Me.gSlabPLIndexLabel)
        Me.PLPSFPanel.Controls.Add(Me.gSlabPLNumEditNL)
        Me.PLPSFPanel.Name = "PLPSFPanel"
        '
        'ExLineLoadsPLIndexLabel
        '
        resources.ApplyResources(Me.ExLineLoadsPLIndexLabel, "ExLineLoadsPLIndexLabel")
        Me.ExLineLoadsPLIndexLabel.BackColor = System.Drawing.Color.Transparent
        Me.ExLineLoadsPLIndexLabel.Name = "ExLineLoadsPLIndexLabel"
        Me.ExLineLoadsPLIndexLabel.TabStop = False
        '
        'ExLineLoadsPLNumEditNL
        '
        resources.ApplyResources(Me.ExLineLoadsPLNumEditNL, "ExLineLoadsPLNumEditNL")
        Me.ExLineLoadsPLNumEditNL.Name = "ExLineLoadsPLNumEditNL"
        Me.ExLineLoadsPLNumEditNL.Value = 0.0R
        Me.ExLineLoadsPLNumEditNL.ValueType = SellaVia.Windows.NumEditNL.EditType.Positive
        '
        'mRPLIndexLabel
        '
        resources.ApplyResources(Me.mRPLIndexLabel, "mRPLIndexLabel")
        Me.mRPLIndexLabel.BackColor = System.Drawing.Color.Transparent
        Me.mRPLIndexLabel.Name = "mRPLIndexLabel"
        Me.mRPLIndexLabel.TabStop = False
        '
        'mRPLNumEditNL
        '
        resources.ApplyResources(Me.mRPLNumEditNL, "mRPLNumEditNL")
        Me.mRPLNumEditNL.Name = "mRPLNumEditNL"
        Me.mRPLNumEditNL.Value = 0.0R
        Me.mRPLNumEditNL.ValueType = SellaVia.Windows.NumEditNL.EditType.Positive
        '
        'pSlabPLIndexLabel
        '
        resources.ApplyResources(Me.pSlabPLIndexLabel, "pSlabPLIndexLabel")
        Me.pSlabPLIndexLabel.BackColor = System.Drawing.Color.Transparent
        Me.pSlabPLIndexLabel.Name = "pSlabPLIndexLabel"
        Me.pSlabPLIndexLabel.TabStop = False
        '
        'pSlabPLNumEditNL
        '
        resources.ApplyResources(Me.pSlabPLNumEditNL, "pSlabPLNumEditNL")
        Me.pSlabPLNumEditNL.Name = "pSlabPLNumEditNL"
        Me.pSlabPLNumEditNL.Value = 0.0R
        Me.pSlabPLNumEditNL.ValueType = SellaVia.Windows.NumEditNL.EditType.Positive
        '
        'BalustradePLIndexLabel
        '
        resources.ApplyResources(Me.BalustradePLIndexLabel, "BalustradePLIndexLabel")
        Me.BalustradePLIndexLabel.BackColor = System.Drawing.Color.Transparent
        Me.BalustradePLIndexLabel.Name = "BalustradePLIndexLabel"
        Me.BalustradePLIndexLabel.TabStop = False
        '
        'BalustradePLNumEditNL
        '
        resources.ApplyResources(Me.BalustradePLNumEditNL, "BalustradePLNumEditNL")
        Me.BalustradePLNumEditNL.Name = "BalustradePLNumEditNL"
        Me.BalustradePLNumEditNL.Value = 0.0R
        Me.BalustradePLNumEditNL.ValueType = SellaVia.Windows.NumEditNL.EditType.Positive
        '
        'CoverPLIndexLabel
        '
        resources.ApplyResources(Me.CoverPLIndexLabel, "CoverPLIndexLabel")
        Me.CoverPLIndexLabel.BackColor = System.Drawing.Color.Transparent
        Me.CoverPLIndexLabel.Name = "CoverPLIndexLabel"
        Me.CoverPLIndexLabel.TabStop = False
        '
        'CoverPLNumEditNL
        '
        resources.ApplyResources(Me.CoverPLNumEditNL, "CoverPLNumEditNL")
        Me.CoverPLNumEditNL.Name = "CoverPLNumEditNL"
        Me.CoverPLNumEditNL.Value = 0.0R
        Me.CoverPLNumEditNL.ValueType = SellaVia.Windows.NumEditNL.EditType.Positive
        '
        'gSlabPLIndexLabel
        '
        resources.ApplyResources(Me.gSlabPLIndexLabel, "gSlabPLIndexLabel")
        Me.gSlabPLIndexLabel.BackColor = System.Drawing.Color.Transparent
        Me.gSlabPLIndexLabel.Name = "gSlabPLIndexLabel"
        Me.gSlabPLIndexLabel.TabStop = False
        '
        'gSlabPLNumEditNL
        '
        resources.ApplyResources(Me.gSlabPLNumEditNL, "gSlabPLNumEditNL")
        Me.gSlabPLNumEditNL.Name = "gSlabPLNumEditNL"
        Me.gSlabPLNumEditNL.Value = 0.0R
        Me.gSlabPLNumEditNL.ValueType = SellaVia.Windows.NumEditNL.EditType.Positive
        '
        'NLPSFPanel
        '
        resources.ApplyResources(Me.NLPSFPanel, "NLPSFPanel")
        Me.NLPSFPanel.Controls.Add(Me.mfNLIndexLabel)
        Me.NLPSFPanel.Controls.Add(Me.mfNLNumEditNL)
        Me.NLPSFPanel.Controls.Add(Me.pNLIndexLabel)
        Me.NLPSFPanel.Controls.Add(Me.pNLNumEditNL)
        Me.NLPSFPanel.Controls.Add(Me.ggNLIndexLabel)
        Me.NLPSFPanel.Controls.Add(Me.ggNLNumEditNL)
        Me.NLPSFPanel.Controls.Add(Me.gNLIndexLabel)
        Me.NLPSFPanel.Controls.Add(Me.gNLNumEditNL)
        Me.NLPSFPanel.Name = "NLPSFPanel"
        '
        'mfNLIndexLabel
        '
        resources.ApplyResources(Me.mfNLIndexLabel, "mfNLIndexLabel")
        Me.mfNLIndexLabel.BackColor = System.Drawing.Color.Transparent
        Me.mfNLIndexLabel.Name = "mfNLIndexLabel"
        Me.mfNLIndexLabel.TabStop = False
        '
        'mfNLNumEditNL
        '
        resources.ApplyResources(Me.mfNLNumEditNL, "mfNLNumEditNL")
        Me.mfNLNumEditNL.Name = "mfNLNumEditNL"
        Me.mfNLNumEditNL.Value = 0.0R
        Me.mfNLNumEditNL.ValueType = SellaVia.Windows.NumEditNL.EditType.Positive
        '
        'pNLIndexLabel
        '
        resources.ApplyResources(Me.pNLIndexLabel, "pNLIndexLabel")
        Me.pNLIndexLabel.BackColor = System.Drawing.Color.Transparent
        Me.pNLIndexLabel.Name = "pNLIndexLabel"
        Me.pNLIndexLabel.TabStop = False
        '
        'pNLNumEditNL
        '
        resources.ApplyResources(Me.pNLNumEditNL, "pNLNumEditNL")
        Me.pNLNumEditNL.Name = "pNLNumEditNL"
        Me.pNLNumEditNL.Value = 0.0R
        Me.pNLNumEditNL.ValueType = SellaVia.Windows.NumEditNL.EditType.Positive
        '
        'ggNLIndexLabel
        '
        resources.ApplyResources(Me.ggNLIndexLabel, "ggNLIndexLabel")
        Me.ggNLIndexLabel.BackColor = System.Drawing.Color.Transparent
        Me.ggNLIndexLabel.Name = "ggNLIndexLabel"
        Me.ggNLIndexLabel.TabStop = False
        '
        'ggNLNumEditNL
        '
        resources.ApplyResources(Me.ggNLNumEditNL, "ggNLNumEditNL")
        Me.ggNLNumEditNL.Name = "ggNLNumEditNL"
        Me.ggNLNumEditNL.Value = 0.0R
        Me.ggNLNumEditNL.ValueType = SellaVia.Windows.NumEditNL.EditType.Positive
        '
        'gNLIndexLabel
        '
        resources.ApplyResources(Me.gNLIndexLabel, "gNLIndexLabel")
        Me.gNLIndexLabel.BackColor = System.Drawing.Color.Transparent
        Me.gNLIndexLabel.Name = "gNLIndexLabel"
        Me.gNLIndexLabel.TabStop = False
        '
        'gNLNumEditNL
        '
        resources.ApplyResources(Me.gNLNumEditNL, "gNLNumEditNL")
        Me.gNLNumEditNL.Name = "gNLNumEditNL"
        Me.gNLNumEditNL.Value = 0.0R
        Me.gNLNumEditNL.ValueType = SellaVia.Windows.NumEditNL.EditType.Positive
        '
        'PSFswePanel
        '
        resources.ApplyResources(Me.PSFswePanel, "PSFswePanel")
        Me.PSFswePanel.Controls.Add(Me.mueSnowComboBox)
        Me.PSFswePanel.Controls.Add(Me.GammaMLabel)
        Me.PSFswePanel.Controls.Add(Me.Label4)
        Me.PSFswePanel.Controls.Add(Me.Label3)
        Me.PSFswePanel.Controls.Add(Me.Label2)
        Me.PSFswePanel.Controls.Add(Me.SaftyClassComboBox)
        Me.PSFswePanel.Controls.Add(Me.Line3D1)
        Me.PSFswePanel.Controls.Add(Me.Label1)
        Me.PSFswePanel.Controls.Add(Me.SaftyClassIndexLabel)
        Me.PSFswePanel.Controls.Add(Me.mueSnowIndexLabel)
        Me.PSFswePanel.Name = "PSFswePanel"
        '
        'mueSnowComboBox
        '
        resources.ApplyResources(Me.mueSnowComboBox, "mueSnowComboBox")
        Me.mueSnowComboBox.FormattingEnabled = True
        Me.mueSnowComboBox.Name = "mueSnowComboBox"
        '
        'GammaMLabel
        '
        resources.ApplyResources(Me.GammaMLabel, "GammaMLabel")
        Me.GammaMLabel.Name = "GammaMLabel"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'SaftyClassComboBox
        '
        resources.ApplyResources(Me.SaftyClassComboBox, "SaftyClassComboBox")
        Me.SaftyClassComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SaftyClassComboBox.FormattingEnabled = True
        Me.SaftyClassComboBox.Items.AddRange(New Object() {resources.GetString("SaftyClassComboBox.Items"), resources.GetString("SaftyClassComboBox.Items1"), resources.GetString("SaftyClassComboBox.Items2")})
        Me.SaftyClassComboBox.Name = "SaftyClassComboBox"
        '
        'Line3D1
        '
        resources.ApplyResources(Me.Line3D1, "Line3D1")
        Me.Line3D1.Color1 = System.Drawing.Color.Gray
        Me.Line3D1.Color2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Line3D1.Name = "Line3D1"
        Me.Line3D1.TabStop = False
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'SaftyClassIndexLabel
        '
        resources.ApplyResources(Me.SaftyClassIndexLabel, "SaftyClassIndexLabel")
        Me.SaftyClassIndexLabel.BackColor = System.Drawing.Color.Transparent
        Me.SaftyClassIndexLabel.Name = "SaftyClassIndexLabel"
        Me.SaftyClassIndexLabel.TabStop = False
        '
        'mueSnowIndexLabel
        '
        resources.ApplyResources(Me.mueSnowIndexLabel, "mueSnowIndexLabel")
        Me.mueSnowIndexLabel.BackColor = System.Drawing.Color.Transparent
        Me.mueSnowIndexLabel.Name = "mueSnowIndexLabel"
        Me.mueSnowIndexLabel.TabStop = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.PSFTabPage)
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'PSFTabPage
        '
        Me.PSFTabPage.Controls.Add(Me.PSFTabBackgroundPanel)
        resources.ApplyResources(Me.PSFTabPage, "PSFTabPage")
        Me.PSFTabPage.Name = "PSFTabPage"
        Me.PSFTabPage.UseVisualStyleBackColor = True
        '
        'PSFTabBackgroundPanel
        '
        Me.PSFTabBackgroundPanel.Controls.Add(Me.PSFContinueButton)
        Me.PSFTabBackgroundPanel.Controls.Add(Me.TSFBackButton)
        Me.PSFTabBackgroundPanel.Controls.Add(Me.PSFGroupBox)
        resources.ApplyResources(Me.PSFTabBackgroundPanel, "PSFTabBackgroundPanel")
        Me.PSFTabBackgroundPanel.Name = "PSFTabBackgroundPanel"
        '
        'PSFContinueButton
        '
        resources.ApplyResources(Me.PSFContinueButton, "PSFContinueButton")
        Me.PSFContinueButton.Name = "PSFContinueButton"
        Me.PSFContinueButton.Tag = "continue"
        '
        'TSFBackButton
        '
        resources.ApplyResources(Me.TSFBackButton, "TSFBackButton")
        Me.TSFBackButton.Name = "TSFBackButton"
        Me.TSFBackButton.Tag = "back"
        '
        'PSFGroupBox
        '
        resources.ApplyResources(Me.PSFGroupBox, "PSFGroupBox")
        Me.PSFGroupBox.Controls.Add(Me.PSFContainerPanel)
        Me.PSFGroupBox.Name = "PSFGroupBox"
        Me.PSFGroupBox.TabStop = False
        '
        'PSFContainerPanel
        '
        resources.ApplyResources(Me.PSFContainerPanel, "PSFContainerPanel")
        Me.PSFContainerPanel.Controls.Add(Me.DefaultPSFPanel)
        Me.PSFContainerPanel.Name = "PSFContainerPanel"
        '
        'DefaultPSFPanel
        '
        resources.ApplyResources(Me.DefaultPSFPanel, "DefaultPSFPanel")
        Me.DefaultPSFPanel.Controls.Add(Me.Line3D2)
        Me.DefaultPSFPanel.Controls.Add(Me.PSFfreeRadioButton)
        Me.DefaultPSFPanel.Controls.Add(Me.PSFDefaultRadioButton)
        Me.DefaultPSFPanel.Name = "DefaultPSFPanel"
        '
        'Line3D2
        '
        resources.ApplyResources(Me.Line3D2, "Line3D2")
        Me.Line3D2.Color1 = System.Drawing.Color.Gray
        Me.Line3D2.Color2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Line3D2.Name = "Line3D2"
        Me.Line3D2.TabStop = False
        '
        'PSFfreeRadioButton
        '
        resources.ApplyResources(Me.PSFfreeRadioButton, "PSFfreeRadioButton")
        Me.PSFfreeRadioButton.Name = "PSFfreeRadioButton"
        Me.PSFfreeRadioButton.TabStop = True
        Me.PSFfreeRadioButton.UseVisualStyleBackColor = True
        '
        'PSFDefaultRadioButton
        '
        resources.ApplyResources(Me.PSFDefaultRadioButton, "PSFDefaultRadioButton")
        Me.PSFDefaultRadioButton.Name = "PSFDefaultRadioButton"
        Me.PSFDefaultRadioButton.TabStop = True
        Me.PSFDefaultRadioButton.UseVisualStyleBackColor = True
        '
        'gpPSFPanel
        '
        resources.ApplyResources(Me.gpPSFPanel, "gpPSFPanel")
        Me.gpPSFPanel.Controls.Add(Me.pIndexLabel)
        Me.gpPSFPanel.Controls.Add(Me.pNumEditNL)
        Me.gpPSFPanel.Controls.Add(Me.gIndexLabel)
        Me.gpPSFPanel.Controls.Add(Me.gNumEditNL)
        Me.gpPSFPanel.Name = "gpPSFPanel"
        '
        'pIndexLabel
        '
        resources.ApplyResources(Me.pIndexLabel, "pIndexLabel")
        Me.pIndexLabel.BackColor = System.Drawing.Color.Transparent
        Me.pIndexLabel.Name = "pIndexLabel"
        Me.pIndexLabel.TabStop = False
        '
        'pNumEditNL
        '
        resources.ApplyResources(Me.pNumEditNL, "pNumEditNL")
        Me.pNumEditNL.Name = "pNumEditNL"
        Me.pNumEditNL.Value = 0.0R
        Me.pNumEditNL.ValueType = SellaVia.Windows.NumEditNL.EditType.Positive
        '
        'gIndexLabel
        '
        resources.ApplyResources(Me.gIndexLabel, "gIndexLabel")
        Me.gIndexLabel.BackColor = System.Drawing.Color.Transparent
        Me.gIndexLabel.Name = "gIndexLabel"
        Me.gIndexLabel.TabStop = False
        '
        'gNumEditNL
        '
        resources.ApplyResources(Me.gNumEditNL, "gNumEditNL")
        Me.gNumEditNL.Name = "gNumEditNL"
        Me.gNumEditNL.Value = 0.0R
        Me.gNumEditNL.ValueType = SellaVia.Windows.NumEditNL.EditType.Positive
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'gpsnowPSFPanel
        '
        resources.ApplyResources(Me.gpsnowPSFPanel, "gpsnowPSFPanel")
        Me.gpsnowPSFPanel.Controls.Add(Me.IndexLabel6)
        Me.gpsnowPSFPanel.Controls.Add(Me.snowNumEditNL_US)
        Me.gpsnowPSFPanel.Controls.Add(Me.IndexLabel1)
        Me.gpsnowPSFPanel.Controls.Add(Me.pNumEditNL_US)
        Me.gpsnowPSFPanel.Controls.Add(Me.IndexLabel5)
        Me.gpsnowPSFPanel.Controls.Add(Me.gNumEditNL_US)
        Me.gpsnowPSFPanel.Name = "gpsnowPSFPanel"
        '
        'IndexLabel6
        '
        resources.ApplyResources(Me.IndexLabel6, "IndexLabel6")
        Me.IndexLabel6.BackColor = System.Drawing.Color.Transparent
        Me.IndexLabel6.Name = "IndexLabel6"
        Me.IndexLabel6.TabStop = False
        '
        'snowNumEditNL_US
        '
        resources.ApplyResources(Me.snowNumEditNL_US, "snowNumEditNL_US")
        Me.snowNumEditNL_US.Name = "snowNumEditNL_US"
        Me.snowNumEditNL_US.Value = 0.0R
        Me.snowNumEditNL_US.ValueType = SellaVia.Windows.NumEditNL.EditType.Positive
        '
        'IndexLabel1
        '
        resources.ApplyResources(Me.IndexLabel1, "IndexLabel1")
        Me.IndexLabel1.BackColor = System.Drawing.Color.Transparent
        Me.IndexLabel1.Name = "IndexLabel1"
        Me.IndexLabel1.TabStop = False
        '
        'pNumEditNL_US
        '
        resources.ApplyResources(Me.pNumEditNL_US, "pNumEditNL_US")
        Me.pNumEditNL_US.Name = "pNumEditNL_US"
        Me.pNumEditNL_US.Value = 0.0R
        Me.pNumEditNL_US.ValueType = SellaVia.Windows.NumEditNL.EditType.Positive
        '
        'IndexLabel5
        '
        resources.ApplyResources(Me.IndexLabel5, "IndexLabel5")
        Me.IndexLabel5.BackColor = System.Drawing.Color.Transparent
        Me.IndexLabel5.Name = "IndexLabel5"
        Me.IndexLabel5.TabStop = False
        '
        'gNumEditNL_US
        '
        resources.ApplyResources(Me.gNumEditNL_US, "gNumEditNL_US")
        Me.gNumEditNL_US.Name = "gNumEditNL_US"
        Me.gNumEditNL_US.Value = 0.0R
        Me.gNumEditNL_US.ValueType = SellaVia.Windows.NumEditNL.EditType.Positive
        '
        'frmPartialSafetyFactors
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.gpsnowPSFPanel)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.NLHIT22PSFPanel)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.PLPSFPanel)
        Me.Controls.Add(Me.NLPSFPanel)
        Me.Controls.Add(Me.PSFswePanel)
        Me.Controls.Add(Me.gpPSFPanel)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "frmPartialSafetyFactors"
        Me.NLHIT22PSFPanel.ResumeLayout(False)
        Me.NLHIT22PSFPanel.PerformLayout()
        Me.PLPSFPanel.ResumeLayout(False)
        Me.PLPSFPanel.PerformLayout()
        Me.NLPSFPanel.ResumeLayout(False)
        Me.NLPSFPanel.PerformLayout()
        Me.PSFswePanel.ResumeLayout(False)
        Me.PSFswePanel.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.PSFTabPage.ResumeLayout(False)
        Me.PSFTabBackgroundPanel.ResumeLayout(False)
        Me.PSFGroupBox.ResumeLayout(False)
        Me.PSFContainerPanel.ResumeLayout(False)
        Me.DefaultPSFPanel.ResumeLayout(False)
        Me.DefaultPSFPanel.PerformLayout()
        Me.gpPSFPanel.ResumeLayout(False)
        Me.gpPSFPanel.PerformLayout()
        Me.gpsnowPSFPanel.ResumeLayout(False)
        Me.gpsnowPSFPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents PSFTabPage As System.Windows.Forms.TabPage
    Friend WithEvents PSFGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents PSFContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents DefaultPSFPanel As System.Windows.Forms.Panel
    Friend WithEvents PSFfreeRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents PSFDefaultRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Line3D2 As SellaVia.Windows.Line3D
    Friend WithEvents gpPSFPanel As System.Windows.Forms.Panel
    Friend WithEvents pIndexLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents pNumEditNL As SellaVia.Windows.NumEditNL
    Friend WithEvents gIndexLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents gNumEditNL As SellaVia.Windows.NumEditNL
    Friend WithEvents PSFswePanel As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SaftyClassIndexLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents mueSnowIndexLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents SaftyClassComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Line3D1 As SellaVia.Windows.Line3D
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GammaMLabel As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents NLPSFPanel As System.Windows.Forms.Panel
    Friend WithEvents mfNLIndexLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents mfNLNumEditNL As SellaVia.Windows.NumEditNL
    Friend WithEvents pNLIndexLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents pNLNumEditNL As SellaVia.Windows.NumEditNL
    Friend WithEvents ggNLIndexLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents ggNLNumEditNL As SellaVia.Windows.NumEditNL
    Friend WithEvents gNLIndexLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents gNLNumEditNL As SellaVia.Windows.NumEditNL
    Friend WithEvents PLPSFPanel As System.Windows.Forms.Panel
    Friend WithEvents ExLineLoadsPLIndexLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents ExLineLoadsPLNumEditNL As SellaVia.Windows.NumEditNL
    Friend WithEvents mRPLIndexLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents mRPLNumEditNL As SellaVia.Windows.NumEditNL
    Friend WithEvents pSlabPLIndexLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents pSlabPLNumEditNL As SellaVia.Windows.NumEditNL
    Friend WithEvents BalustradePLIndexLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents BalustradePLNumEditNL As SellaVia.Windows.NumEditNL
    Friend WithEvents CoverPLIndexLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents CoverPLNumEditNL As SellaVia.Windows.NumEditNL
    Friend WithEvents gSlabPLIndexLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents gSlabPLNumEditNL As SellaVia.Windows.NumEditNL
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents mueSnowComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents PSFContinueButton As System.Windows.Forms.Button
    Friend WithEvents TSFBackButton As System.Windows.Forms.Button
    Friend WithEvents NLHIT22PSFPanel As System.Windows.Forms.Panel
    Friend WithEvents psiNLNumEditNL2 As SellaVia.Windows.NumEditNL
    Friend WithEvents mfNLNumEditNL2 As SellaVia.Windows.NumEditNL
    Friend WithEvents IndexLabel2 As SellaVia.Windows.IndexLabel
    Friend WithEvents pNLNumEditNL2 As SellaVia.Windows.NumEditNL
    Friend WithEvents IndexLabel3 As SellaVia.Windows.IndexLabel
    Friend WithEvents ggNLNumEditNL2 As SellaVia.Windows.NumEditNL
    Friend WithEvents IndexLabel4 As SellaVia.Windows.IndexLabel
    Friend WithEvents gNLNumEditNL2 As SellaVia.Windows.NumEditNL
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents GrowLabel1 As SellaVia.Windows.GrowLabel
    Friend WithEvents GrowLabel2 As SellaVia.Windows.GrowLabel
    Friend WithEvents PSFTabBackgroundPanel As System.Windows.Forms.Panel
    Friend WithEvents Label10 As Label
    Friend WithEvents gpsnowPSFPanel As Panel
    Friend WithEvents IndexLabel6 As SellaVia.Windows.IndexLabel
    Friend WithEvents snowNumEditNL_US As SellaVia.Windows.NumEditNL
    Friend WithEvents IndexLabel1 As SellaVia.Windows.IndexLabel
    Friend WithEvents pNumEditNL_US As SellaVia.Windows.NumEditNL
    Friend WithEvents IndexLabel5 As SellaVia.Windows.IndexLabel
    Friend WithEvents gNumEditNL_US As SellaVia.Windows.NumEditNL
End Class
