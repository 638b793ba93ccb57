Partial Class frmBearing
	Inherits frmViewBase
	Implements SellaVia.Common.IView

    ''' <summary>
    ''' Windows 窗体设计器所必需的。
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBearing))
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ButtonImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.SupportTypeImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.BearingPieceTypeImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlNotchInput = New System.Windows.Forms.Panel()
        Me.txtNotchEnd = New SellaVia.Windows.NumEditNL()
        Me.txtNotchStart = New SellaVia.Windows.NumEditNL()
        Me.Line3D8 = New SellaVia.Windows.Line3D()
        Me.lblNotchEnd = New SellaVia.Windows.IndexLabel()
        Me.lblNotchStart = New SellaVia.Windows.IndexLabel()
        Me.ExtraCase3Panel = New System.Windows.Forms.Panel()
        Me.cbxBearingSideLength = New System.Windows.Forms.ComboBox()
        Me.lblBearingSideLength = New SellaVia.Windows.IndexLabel()
        Me.Line3D7 = New SellaVia.Windows.Line3D()
        Me.ExtraCase4Panel = New System.Windows.Forms.Panel()
        Me.Line3D4 = New SellaVia.Windows.Line3D()
        Me.CornerPointSupportCase4CheckBox = New System.Windows.Forms.CheckBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ExtraCase6Panel = New System.Windows.Forms.Panel()
        Me.Line3D6 = New SellaVia.Windows.Line3D()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.LineSupportCase6RadioButton = New System.Windows.Forms.RadioButton()
        Me.PointSupportCase6RadioButton = New System.Windows.Forms.RadioButton()
        Me.ExtraCase5Panel = New System.Windows.Forms.Panel()
        Me.Line3D5 = New SellaVia.Windows.Line3D()
        Me.RightPointSupportCase5CheckBox = New System.Windows.Forms.CheckBox()
        Me.LeftPointSupportCase5CheckBox = New System.Windows.Forms.CheckBox()
        Me.CornerPointSupportCase5CheckBox = New System.Windows.Forms.CheckBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.BearingTabPage = New System.Windows.Forms.TabPage()
        Me.BearingTabBackgroundPanel = New System.Windows.Forms.Panel()
        Me.BearingContinueButton = New System.Windows.Forms.Button()
        Me.BearingBackButton = New System.Windows.Forms.Button()
        Me.BearingGroupBox = New System.Windows.Forms.GroupBox()
        Me.BearingContainerPanel = New System.Windows.Forms.Panel()
        Me.BearingPanel = New System.Windows.Forms.Panel()
        Me.ExtraPanel = New System.Windows.Forms.Panel()
        Me.YBearingPanel = New System.Windows.Forms.Panel()
        Me.Line3D3 = New SellaVia.Windows.Line3D()
        Me.YAddButton = New System.Windows.Forms.Button()
        Me.YDelButton = New System.Windows.Forms.Button()
        Me.YWizButton = New System.Windows.Forms.Button()
        Me.YBearingDataGridView = New System.Windows.Forms.DataGridView()
        Me.Y_Nr = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Y_x0 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Y_L = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Y_SupportType = New SellaVia.Windows.ImageComboBoxColumn()
        Me.Y_HeightOffset = New SellaVia.Windows.ImageComboBoxColumn()
        Me.HeightOffsetTypeImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.Y_ComponentWidth = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Y_ConcreteCover = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.XBearingPanel = New System.Windows.Forms.Panel()
        Me.Line3D2 = New SellaVia.Windows.Line3D()
        Me.XAddButton = New System.Windows.Forms.Button()
        Me.XDelButton = New System.Windows.Forms.Button()
        Me.XWizButton = New System.Windows.Forms.Button()
        Me.XBearingDataGridView = New System.Windows.Forms.DataGridView()
        Me.X_Nr = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.X_x0 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.X_L = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.X_SupportType = New SellaVia.Windows.ImageComboBoxColumn()
        Me.X_HeightOffset = New SellaVia.Windows.ImageComboBoxColumn()
        Me.X_ComponentWidth = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.X_ConcreteCover = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SupportTypeImageCombo = New System.Windows.Forms.ImageCombo()
        Me.BearingPieceTypeComboBox = New System.Windows.Forms.ImageCombo()
        Me.EdgeElementLengthPanel = New System.Windows.Forms.Panel()
        Me.cbxEdgeElementLength = New System.Windows.Forms.ComboBox()
        Me.lbEdgeElementLength = New SellaVia.Windows.IndexLabel()
        Me.Line3D9 = New SellaVia.Windows.Line3D()
        Me.pnlHeightOffset = New System.Windows.Forms.Panel()
        Me.cbxHeightOffsetTypeX = New System.Windows.Forms.ImageCombo()
        Me.Line3D10 = New SellaVia.Windows.Line3D()
        Me.txtHeightOffsetWidthX = New SellaVia.Windows.NumEditNL()
        Me.lblHeightOffsetWidthX = New SellaVia.Windows.IndexLabel()
        Me.lblHeightOffsetX = New SellaVia.Windows.IndexLabel()
        Me.pnlHeightOffsetY = New System.Windows.Forms.Panel()
        Me.cbxHeightOffsetTypeY = New System.Windows.Forms.ImageCombo()
        Me.Line3D11 = New SellaVia.Windows.Line3D()
        Me.txtHeightOffsetWidthY = New SellaVia.Windows.NumEditNL()
        Me.lblHeightOffsetWidthY = New SellaVia.Windows.IndexLabel()
        Me.lblHeightOffsetY = New SellaVia.Windows.IndexLabel()
        Me.pnlBearingType = New System.Windows.Forms.Panel()
        Me.Line3D1 = New SellaVia.Windows.Line3D()
        Me.pnlNotchInput.SuspendLayout()
        Me.ExtraCase3Panel.SuspendLayout()
        Me.ExtraCase4Panel.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ExtraCase6Panel.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ExtraCase5Panel.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.BearingTabPage.SuspendLayout()
        Me.BearingTabBackgroundPanel.SuspendLayout()
        Me.BearingGroupBox.SuspendLayout()
        Me.BearingContainerPanel.SuspendLayout()
        Me.BearingPanel.SuspendLayout()
        Me.YBearingPanel.SuspendLayout()
        CType(Me.YBearingDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XBearingPanel.SuspendLayout()
        CType(Me.XBearingDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.EdgeElementLengthPanel.SuspendLayout()
        Me.pnlHeightOffset.SuspendLayout()
        Me.pnlHeightOffsetY.SuspendLayout()
        Me.pnlBearingType.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonImageList
        '
        Me.ButtonImageList.ImageStream = CType(resources.GetObject("ButtonImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ButtonImageList.TransparentColor = System.Drawing.Color.White
        Me.ButtonImageList.Images.SetKeyName(0, "wizard.png")
        Me.ButtonImageList.Images.SetKeyName(1, "Delete.bmp")
        Me.ButtonImageList.Images.SetKeyName(2, "InsertRow.ico")
        '
        'SupportTypeImageList
        '
        Me.SupportTypeImageList.ImageStream = CType(resources.GetObject("SupportTypeImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.SupportTypeImageList.TransparentColor = System.Drawing.Color.Magenta
        Me.SupportTypeImageList.Images.SetKeyName(0, "Einspannung.bmp")
        Me.SupportTypeImageList.Images.SetKeyName(1, "Auflagersymbol-grün.bmp")
        Me.SupportTypeImageList.Images.SetKeyName(2, "Keine Auflager.bmp")
        '
        'BearingPieceTypeImageList
        '
        Me.BearingPieceTypeImageList.ImageStream = CType(resources.GetObject("BearingPieceTypeImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.BearingPieceTypeImageList.TransparentColor = System.Drawing.Color.Magenta
        Me.BearingPieceTypeImageList.Images.SetKeyName(0, "Linienlagerung - durchgängig.bmp")
        Me.BearingPieceTypeImageList.Images.SetKeyName(1, "Linienlagerung - zweiteilig.bmp")
        '
        'pnlNotchInput
        '
        resources.ApplyResources(Me.pnlNotchInput, "pnlNotchInput")
        Me.pnlNotchInput.Controls.Add(Me.txtNotchEnd)
        Me.pnlNotchInput.Controls.Add(Me.txtNotchStart)
        Me.pnlNotchInput.Controls.Add(Me.Line3D8)
        Me.pnlNotchInput.Controls.Add(Me.lblNotchEnd)
        Me.pnlNotchInput.Controls.Add(Me.lblNotchStart)
        Me.pnlNotchInput.Name = "pnlNotchInput"
        '
        'txtNotchEnd
        '
        resources.ApplyResources(Me.txtNotchEnd, "txtNotchEnd")
        Me.txtNotchEnd.Name = "txtNotchEnd"
        Me.txtNotchEnd.Value = 0.0R
        Me.txtNotchEnd.ValueType = SellaVia.Windows.NumEditNL.EditType.Double
        '
        'txtNotchStart
        '
        resources.ApplyResources(Me.txtNotchStart, "txtNotchStart")
        Me.txtNotchStart.Name = "txtNotchStart"
        Me.txtNotchStart.Value = 0.0R
        Me.txtNotchStart.ValueType = SellaVia.Windows.NumEditNL.EditType.Double
        '
        'Line3D8
        '
        resources.ApplyResources(Me.Line3D8, "Line3D8")
        Me.Line3D8.Color1 = System.Drawing.Color.Gray
        Me.Line3D8.Color2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Line3D8.Name = "Line3D8"
        Me.Line3D8.TabStop = False
        '
        'lblNotchEnd
        '
        resources.ApplyResources(Me.lblNotchEnd, "lblNotchEnd")
        Me.lblNotchEnd.BackColor = System.Drawing.Color.Transparent
        Me.lblNotchEnd.Name = "lblNotchEnd"
        Me.lblNotchEnd.TabStop = False
        '
        'lblNotchStart
        '
        resources.ApplyResources(Me.lblNotchStart, "lblNotchStart")
        Me.lblNotchStart.BackColor = System.Drawing.Color.Transparent
        Me.lblNotchStart.Name = "lblNotchStart"
        Me.lblNotchStart.TabStop = False
        '
        'ExtraCase3Panel
        '
        resources.ApplyResources(Me.ExtraCase3Panel, "ExtraCase3Panel")
        Me.ExtraCase3Panel.Controls.Add(Me.cbxBearingSideLength)
        Me.ExtraCase3Panel.Controls.Add(Me.lblBearingSideLength)
        Me.ExtraCase3Panel.Controls.Add(Me.Line3D7)
        Me.ExtraCase3Panel.Name = "ExtraCase3Panel"
        '
        'cbxBearingSideLength
        '
        resources.ApplyResources(Me.cbxBearingSideLength, "cbxBearingSideLength")
        Me.cbxBearingSideLength.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxBearingSideLength.FormattingEnabled = True
        Me.cbxBearingSideLength.Name = "cbxBearingSideLength"
        '
        'lblBearingSideLength
        '
        resources.ApplyResources(Me.lblBearingSideLength, "lblBearingSideLength")
        Me.lblBearingSideLength.BackColor = System.Drawing.Color.Transparent
        Me.lblBearingSideLength.Name = "lblBearingSideLength"
        Me.lblBearingSideLength.TabStop = False
        '
        'Line3D7
        '
        resources.ApplyResources(Me.Line3D7, "Line3D7")
        Me.Line3D7.Color1 = System.Drawing.Color.Gray
        Me.Line3D7.Color2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Line3D7.Name = "Line3D7"
        Me.Line3D7.TabStop = False
        '
        'ExtraCase4Panel
        '
        resources.ApplyResources(Me.ExtraCase4Panel, "ExtraCase4Panel")
        Me.ExtraCase4Panel.Controls.Add(Me.Line3D4)
        Me.ExtraCase4Panel.Controls.Add(Me.CornerPointSupportCase4CheckBox)
        Me.ExtraCase4Panel.Controls.Add(Me.PictureBox1)
        Me.ExtraCase4Panel.Controls.Add(Me.Label4)
        Me.ExtraCase4Panel.Name = "ExtraCase4Panel"
        '
        'Line3D4
        '
        resources.ApplyResources(Me.Line3D4, "Line3D4")
        Me.Line3D4.Color1 = System.Drawing.Color.Gray
        Me.Line3D4.Color2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Line3D4.Name = "Line3D4"
        Me.Line3D4.TabStop = False
        '
        'CornerPointSupportCase4CheckBox
        '
        resources.ApplyResources(Me.CornerPointSupportCase4CheckBox, "CornerPointSupportCase4CheckBox")
        Me.CornerPointSupportCase4CheckBox.Name = "CornerPointSupportCase4CheckBox"
        Me.CornerPointSupportCase4CheckBox.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'ExtraCase6Panel
        '
        resources.ApplyResources(Me.ExtraCase6Panel, "ExtraCase6Panel")
        Me.ExtraCase6Panel.Controls.Add(Me.Line3D6)
        Me.ExtraCase6Panel.Controls.Add(Me.PictureBox4)
        Me.ExtraCase6Panel.Controls.Add(Me.PictureBox3)
        Me.ExtraCase6Panel.Controls.Add(Me.LineSupportCase6RadioButton)
        Me.ExtraCase6Panel.Controls.Add(Me.PointSupportCase6RadioButton)
        Me.ExtraCase6Panel.Name = "ExtraCase6Panel"
        '
        'Line3D6
        '
        resources.ApplyResources(Me.Line3D6, "Line3D6")
        Me.Line3D6.Color1 = System.Drawing.Color.Gray
        Me.Line3D6.Color2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Line3D6.Name = "Line3D6"
        Me.Line3D6.TabStop = False
        '
        'PictureBox4
        '
        resources.ApplyResources(Me.PictureBox4, "PictureBox4")
        Me.PictureBox4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.TabStop = False
        '
        'PictureBox3
        '
        Me.PictureBox3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.PictureBox3, "PictureBox3")
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.TabStop = False
        '
        'LineSupportCase6RadioButton
        '
        resources.ApplyResources(Me.LineSupportCase6RadioButton, "LineSupportCase6RadioButton")
        Me.LineSupportCase6RadioButton.Name = "LineSupportCase6RadioButton"
        Me.LineSupportCase6RadioButton.TabStop = True
        Me.LineSupportCase6RadioButton.UseVisualStyleBackColor = True
        '
        'PointSupportCase6RadioButton
        '
        resources.ApplyResources(Me.PointSupportCase6RadioButton, "PointSupportCase6RadioButton")
        Me.PointSupportCase6RadioButton.Name = "PointSupportCase6RadioButton"
        Me.PointSupportCase6RadioButton.TabStop = True
        Me.PointSupportCase6RadioButton.UseVisualStyleBackColor = True
        '
        'ExtraCase5Panel
        '
        resources.ApplyResources(Me.ExtraCase5Panel, "ExtraCase5Panel")
        Me.ExtraCase5Panel.Controls.Add(Me.Line3D5)
        Me.ExtraCase5Panel.Controls.Add(Me.RightPointSupportCase5CheckBox)
        Me.ExtraCase5Panel.Controls.Add(Me.LeftPointSupportCase5CheckBox)
        Me.ExtraCase5Panel.Controls.Add(Me.CornerPointSupportCase5CheckBox)
        Me.ExtraCase5Panel.Controls.Add(Me.PictureBox2)
        Me.ExtraCase5Panel.Controls.Add(Me.Label5)
        Me.ExtraCase5Panel.Name = "ExtraCase5Panel"
        '
        'Line3D5
        '
        resources.ApplyResources(Me.Line3D5, "Line3D5")
        Me.Line3D5.Color1 = System.Drawing.Color.Gray
        Me.Line3D5.Color2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Line3D5.Name = "Line3D5"
        Me.Line3D5.TabStop = False
        '
        'RightPointSupportCase5CheckBox
        '
        resources.ApplyResources(Me.RightPointSupportCase5CheckBox, "RightPointSupportCase5CheckBox")
        Me.RightPointSupportCase5CheckBox.Name = "RightPointSupportCase5CheckBox"
        Me.RightPointSupportCase5CheckBox.UseVisualStyleBackColor = True
        '
        'LeftPointSupportCase5CheckBox
        '
        resources.ApplyResources(Me.LeftPointSupportCase5CheckBox, "LeftPointSupportCase5CheckBox")
        Me.LeftPointSupportCase5CheckBox.Name = "LeftPointSupportCase5CheckBox"
        Me.LeftPointSupportCase5CheckBox.UseVisualStyleBackColor = True
        '
        'CornerPointSupportCase5CheckBox
        '
        resources.ApplyResources(Me.CornerPointSupportCase5CheckBox, "CornerPointSupportCase5CheckBox")
        Me.CornerPointSupportCase5CheckBox.Name = "CornerPointSupportCase5CheckBox"
        Me.CornerPointSupportCase5CheckBox.UseVisualStyleBackColor = True
        '
        'PictureBox2
        '
        resources.ApplyResources(Me.PictureBox2, "PictureBox2")
        Me.PictureBox2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.TabStop = False
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'TabControl1
        '
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Controls.Add(Me.BearingTabPage)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'BearingTabPage
        '
        Me.BearingTabPage.Controls.Add(Me.BearingTabBackgroundPanel)
        resources.ApplyResources(Me.BearingTabPage, "BearingTabPage")
        Me.BearingTabPage.Name = "BearingTabPage"
        Me.BearingTabPage.UseVisualStyleBackColor = True
        '
        'BearingTabBackgroundPanel
        '
        Me.BearingTabBackgroundPanel.Controls.Add(Me.BearingContinueButton)
        Me.BearingTabBackgroundPanel.Controls.Add(Me.BearingBackButton)
        Me.BearingTabBackgroundPanel.Controls.Add(Me.BearingGroupBox)
        resources.ApplyResources(Me.BearingTabBackgroundPanel, "BearingTabBackgroundPanel")
        Me.BearingTabBackgroundPanel.Name = "BearingTabBackgroundPanel"
        '
        'BearingContinueButton
        '
        resources.ApplyResources(Me.BearingContinueButton, "BearingContinueButton")
        Me.BearingContinueButton.Name = "BearingContinueButton"
        Me.BearingContinueButton.Tag = "continue"
        '
        'BearingBackButton
        '
        resources.ApplyResources(Me.BearingBackButton, "BearingBackButton")
        Me.BearingBackButton.Name = "BearingBackButton"
        Me.BearingBackButton.Tag = "back"
        '
        'BearingGroupBox
        '
        resources.ApplyResources(Me.BearingGroupBox, "BearingGroupBox")
        Me.BearingGroupBox.Controls.Add(Me.BearingContainerPanel)
        Me.BearingGroupBox.Name = "BearingGroupBox"
        Me.BearingGroupBox.TabStop = False
        '
        'BearingContainerPanel
        '
        resources.ApplyResources(Me.BearingContainerPanel, "BearingContainerPanel")
        Me.BearingContainerPanel.Controls.Add(Me.BearingPanel)
        Me.BearingContainerPanel.Name = "BearingContainerPanel"
        '
        'BearingPanel
        '
        resources.ApplyResources(Me.BearingPanel, "BearingPanel")
        Me.BearingPanel.Controls.Add(Me.ExtraPanel)
        Me.BearingPanel.Controls.Add(Me.YBearingPanel)
        Me.BearingPanel.Controls.Add(Me.XBearingPanel)
        Me.BearingPanel.Name = "BearingPanel"
        '
        'ExtraPanel
        '
        resources.ApplyResources(Me.ExtraPanel, "ExtraPanel")
        Me.ExtraPanel.BackColor = System.Drawing.Color.Transparent
        Me.ExtraPanel.Name = "ExtraPanel"
        '
        'YBearingPanel
        '
        resources.ApplyResources(Me.YBearingPanel, "YBearingPanel")
        Me.YBearingPanel.Controls.Add(Me.Line3D3)
        Me.YBearingPanel.Controls.Add(Me.YAddButton)
        Me.YBearingPanel.Controls.Add(Me.YDelButton)
        Me.YBearingPanel.Controls.Add(Me.YWizButton)
        Me.YBearingPanel.Controls.Add(Me.YBearingDataGridView)
        Me.YBearingPanel.Controls.Add(Me.Label3)
        Me.YBearingPanel.Name = "YBearingPanel"
        '
        'Line3D3
        '
        resources.ApplyResources(Me.Line3D3, "Line3D3")
        Me.Line3D3.Color1 = System.Drawing.Color.Gray
        Me.Line3D3.Color2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Line3D3.Name = "Line3D3"
        Me.Line3D3.TabStop = False
        '
        'YAddButton
        '
        resources.ApplyResources(Me.YAddButton, "YAddButton")
        Me.YAddButton.ImageList = Me.ButtonImageList
        Me.YAddButton.Name = "YAddButton"
        Me.YAddButton.UseVisualStyleBackColor = True
        '
        'YDelButton
        '
        resources.ApplyResources(Me.YDelButton, "YDelButton")
        Me.YDelButton.ImageList = Me.ButtonImageList
        Me.YDelButton.Name = "YDelButton"
        Me.YDelButton.UseVisualStyleBackColor = True
        '
        'YWizButton
        '
        resources.ApplyResources(Me.YWizButton, "YWizButton")
        Me.YWizButton.ImageList = Me.ButtonImageList
        Me.YWizButton.Name = "YWizButton"
        Me.YWizButton.UseVisualStyleBackColor = True
        '
        'YBearingDataGridView
        '
        Me.YBearingDataGridView.AllowUserToAddRows = False
        Me.YBearingDataGridView.AllowUserToDeleteRows = False
        DataGridViewCellStyle7.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.YBearingDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle7
        resources.ApplyResources(Me.YBearingDataGridView, "YBearingDataGridView")
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.YBearingDataGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.YBearingDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.YBearingDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Y_Nr, Me.Y_x0, Me.Y_L, Me.Y_SupportType, Me.Y_HeightOffset, Me.Y_ComponentWidth, Me.Y_ConcreteCover})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.YBearingDataGridView.DefaultCellStyle = DataGridViewCellStyle2
        Me.YBearingDataGridView.Name = "YBearingDataGridView"
        Me.YBearingDataGridView.RowHeadersVisible = False
        '
        'Y_Nr
        '
        resources.ApplyResources(Me.Y_Nr, "Y_Nr")
        Me.Y_Nr.Name = "Y_Nr"
        Me.Y_Nr.ReadOnly = True
        Me.Y_Nr.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Y_x0
        '
        resources.ApplyResources(Me.Y_x0, "Y_x0")
        Me.Y_x0.Name = "Y_x0"
        Me.Y_x0.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Y_L
        '
        resources.ApplyResources(Me.Y_L, "Y_L")
        Me.Y_L.Name = "Y_L"
        Me.Y_L.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Y_SupportType
        '
        Me.Y_SupportType.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.Nothing
        Me.Y_SupportType.DisplayStyleForCurrentCellOnly = False
        Me.Y_SupportType.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        resources.ApplyResources(Me.Y_SupportType, "Y_SupportType")
        Me.Y_SupportType.ImageList = Me.SupportTypeImageList
        Me.Y_SupportType.Name = "Y_SupportType"
        Me.Y_SupportType.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'Y_HeightOffset
        '
        Me.Y_HeightOffset.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.Nothing
        Me.Y_HeightOffset.DisplayStyleForCurrentCellOnly = False
        Me.Y_HeightOffset.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        resources.ApplyResources(Me.Y_HeightOffset, "Y_HeightOffset")
        Me.Y_HeightOffset.ImageList = Me.HeightOffsetTypeImageList
        Me.Y_HeightOffset.Name = "Y_HeightOffset"
        '
        'HeightOffsetTypeImageList
        '
        Me.HeightOffsetTypeImageList.ImageStream = CType(resources.GetObject("HeightOffsetTypeImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.HeightOffsetTypeImageList.TransparentColor = System.Drawing.Color.Magenta
        Me.HeightOffsetTypeImageList.Images.SetKeyName(0, "None-HeightOffset.png")
        Me.HeightOffsetTypeImageList.Images.SetKeyName(1, "OU-HeightOffset.png")
        Me.HeightOffsetTypeImageList.Images.SetKeyName(2, "OD-HeightOffset.png")
        Me.HeightOffsetTypeImageList.Images.SetKeyName(3, "WALL-HeightOffset.png")
        '
        'Y_ComponentWidth
        '
        resources.ApplyResources(Me.Y_ComponentWidth, "Y_ComponentWidth")
        Me.Y_ComponentWidth.Name = "Y_ComponentWidth"
        '
        'Y_ConcreteCover
        '
        Me.Y_ConcreteCover.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        resources.ApplyResources(Me.Y_ConcreteCover, "Y_ConcreteCover")
        Me.Y_ConcreteCover.Name = "Y_ConcreteCover"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'XBearingPanel
        '
        resources.ApplyResources(Me.XBearingPanel, "XBearingPanel")
        Me.XBearingPanel.Controls.Add(Me.Line3D2)
        Me.XBearingPanel.Controls.Add(Me.XAddButton)
        Me.XBearingPanel.Controls.Add(Me.XDelButton)
        Me.XBearingPanel.Controls.Add(Me.XWizButton)
        Me.XBearingPanel.Controls.Add(Me.XBearingDataGridView)
        Me.XBearingPanel.Controls.Add(Me.Label2)
        Me.XBearingPanel.Name = "XBearingPanel"
        '
        'Line3D2
        '
        resources.ApplyResources(Me.Line3D2, "Line3D2")
        Me.Line3D2.Color1 = System.Drawing.Color.Gray
        Me.Line3D2.Color2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Line3D2.Name = "Line3D2"
        Me.Line3D2.TabStop = False
        '
        'XAddButton
        '
        resources.ApplyResources(Me.XAddButton, "XAddButton")
        Me.XAddButton.ImageList = Me.ButtonImageList
        Me.XAddButton.Name = "XAddButton"
        Me.XAddButton.UseVisualStyleBackColor = True
        '
        'XDelButton
        '
        resources.ApplyResources(Me.XDelButton, "XDelButton")
        Me.XDelButton.ImageList = Me.ButtonImageList
        Me.XDelButton.Name = "XDelButton"
        Me.XDelButton.UseVisualStyleBackColor = True
        '
        'XWizButton
        '
        resources.ApplyResources(Me.XWizButton, "XWizButton")
        Me.XWizButton.ImageList = Me.ButtonImageList
        Me.XWizButton.Name = "XWizButton"
        Me.XWizButton.UseVisualStyleBackColor = True
        '
        'XBearingDataGridView
        '
        Me.XBearingDataGridView.AllowUserToAddRows = False
        Me.XBearingDataGridView.AllowUserToDeleteRows = False
        DataGridViewCellStyle12.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.XBearingDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle12
        resources.ApplyResources(Me.XBearingDataGridView, "XBearingDataGridView")
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle13.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.XBearingDataGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle13
        Me.XBearingDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.XBearingDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.X_Nr, Me.X_x0, Me.X_L, Me.X_SupportType, Me.X_HeightOffset, Me.X_ComponentWidth, Me.X_ConcreteCover})
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle14.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle14.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle14.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle14.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.XBearingDataGridView.DefaultCellStyle = DataGridViewCellStyle14
        Me.XBearingDataGridView.Name = "XBearingDataGridView"
        Me.XBearingDataGridView.RowHeadersVisible = False
        '
        'X_Nr
        '
        resources.ApplyResources(Me.X_Nr, "X_Nr")
        Me.X_Nr.Name = "X_Nr"
        Me.X_Nr.ReadOnly = True
        Me.X_Nr.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'X_x0
        '
        resources.ApplyResources(Me.X_x0, "X_x0")
        Me.X_x0.Name = "X_x0"
        Me.X_x0.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'X_L
        '
        resources.ApplyResources(Me.X_L, "X_L")
        Me.X_L.Name = "X_L"
        Me.X_L.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'X_SupportType
        '
        Me.X_SupportType.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.Nothing
        Me.X_SupportType.DisplayStyleForCurrentCellOnly = False
        Me.X_SupportType.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        resources.ApplyResources(Me.X_SupportType, "X_SupportType")
        Me.X_SupportType.ImageList = Me.SupportTypeImageList
        Me.X_SupportType.Name = "X_SupportType"
        Me.X_SupportType.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'X_HeightOffset
        '
        Me.X_HeightOffset.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.Nothing
        Me.X_HeightOffset.DisplayStyleForCurrentCellOnly = False
        Me.X_HeightOffset.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        resources.ApplyResources(Me.X_HeightOffset, "X_HeightOffset")
        Me.X_HeightOffset.ImageList = Me.HeightOffsetTypeImageList
        Me.X_HeightOffset.Name = "X_HeightOffset"
        '
        'X_ComponentWidth
        '
        resources.ApplyResources(Me.X_ComponentWidth, "X_ComponentWidth")
        Me.X_ComponentWidth.Name = "X_ComponentWidth"
        '
        'X_ConcreteCover
        '
        Me.X_ConcreteCover.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        resources.ApplyResources(Me.X_ConcreteCover, "X_ConcreteCover")
        Me.X_ConcreteCover.Name = "X_ConcreteCover"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'SupportTypeImageCombo
        '
        resources.ApplyResources(Me.SupportTypeImageCombo, "SupportTypeImageCombo")
        Me.SupportTypeImageCombo.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SupportTypeImageCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SupportTypeImageCombo.FormattingEnabled = True
        Me.SupportTypeImageCombo.ImageList = Me.SupportTypeImageList
        Me.SupportTypeImageCombo.Name = "SupportTypeImageCombo"
        '
        'BearingPieceTypeComboBox
        '
        resources.ApplyResources(Me.BearingPieceTypeComboBox, "BearingPieceTypeComboBox")
        Me.BearingPieceTypeComboBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.BearingPieceTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BearingPieceTypeComboBox.DropDownWidth = 200
        Me.BearingPieceTypeComboBox.FormattingEnabled = True
        Me.BearingPieceTypeComboBox.ImageList = Me.BearingPieceTypeImageList
        Me.BearingPieceTypeComboBox.Name = "BearingPieceTypeComboBox"
        '
        'EdgeElementLengthPanel
        '
        resources.ApplyResources(Me.EdgeElementLengthPanel, "EdgeElementLengthPanel")
        Me.EdgeElementLengthPanel.Controls.Add(Me.cbxEdgeElementLength)
        Me.EdgeElementLengthPanel.Controls.Add(Me.lbEdgeElementLength)
        Me.EdgeElementLengthPanel.Controls.Add(Me.Line3D9)
        Me.EdgeElementLengthPanel.Name = "EdgeElementLengthPanel"
        '
        'cbxEdgeElementLength
        '
        resources.ApplyResources(Me.cbxEdgeElementLength, "cbxEdgeElementLength")
        Me.cbxEdgeElementLength.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxEdgeElementLength.FormattingEnabled = True
        Me.cbxEdgeElementLength.Name = "cbxEdgeElementLength"
        '
        'lbEdgeElementLength
        '
        resources.ApplyResources(Me.lbEdgeElementLength, "lbEdgeElementLength")
        Me.lbEdgeElementLength.BackColor = System.Drawing.Color.Transparent
        Me.lbEdgeElementLength.Name = "lbEdgeElementLength"
        Me.lbEdgeElementLength.TabStop = False
        '
        'Line3D9
        '
        resources.ApplyResources(Me.Line3D9, "Line3D9")
        Me.Line3D9.Color1 = System.Drawing.Color.Gray
        Me.Line3D9.Color2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Line3D9.Name = "Line3D9"
        Me.Line3D9.TabStop = False
        '
        'pnlHeightOffset
        '
        resources.ApplyResources(Me.pnlHeightOffset, "pnlHeightOffset")
        Me.pnlHeightOffset.Controls.Add(Me.cbxHeightOffsetTypeX)
        Me.pnlHeightOffset.Controls.Add(Me.Line3D10)
        Me.pnlHeightOffset.Controls.Add(Me.txtHeightOffsetWidthX)
        Me.pnlHeightOffset.Controls.Add(Me.lblHeightOffsetWidthX)
        Me.pnlHeightOffset.Controls.Add(Me.lblHeightOffsetX)
        Me.pnlHeightOffset.Name = "pnlHeightOffset"
        '
        'cbxHeightOffsetTypeX
        '
        resources.ApplyResources(Me.cbxHeightOffsetTypeX, "cbxHeightOffsetTypeX")
        Me.cbxHeightOffsetTypeX.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cbxHeightOffsetTypeX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxHeightOffsetTypeX.DropDownWidth = 200
        Me.cbxHeightOffsetTypeX.FormattingEnabled = True
        Me.cbxHeightOffsetTypeX.ImageList = Me.HeightOffsetTypeImageList
        Me.cbxHeightOffsetTypeX.Name = "cbxHeightOffsetTypeX"
        '
        'Line3D10
        '
        resources.ApplyResources(Me.Line3D10, "Line3D10")
        Me.Line3D10.Color1 = System.Drawing.Color.Gray
        Me.Line3D10.Color2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Line3D10.Name = "Line3D10"
        Me.Line3D10.TabStop = False
        '
        'txtHeightOffsetWidthX
        '
        resources.ApplyResources(Me.txtHeightOffsetWidthX, "txtHeightOffsetWidthX")
        Me.txtHeightOffsetWidthX.Name = "txtHeightOffsetWidthX"
        Me.txtHeightOffsetWidthX.Value = 0.0R
        Me.txtHeightOffsetWidthX.ValueType = SellaVia.Windows.NumEditNL.EditType.Double
        '
        'lblHeightOffsetWidthX
        '
        resources.ApplyResources(Me.lblHeightOffsetWidthX, "lblHeightOffsetWidthX")
        Me.lblHeightOffsetWidthX.BackColor = System.Drawing.Color.Transparent
        Me.lblHeightOffsetWidthX.Name = "lblHeightOffsetWidthX"
        '
        'lblHeightOffsetX
        '
        resources.ApplyResources(Me.lblHeightOffsetX, "lblHeightOffsetX")
        Me.lblHeightOffsetX.BackColor = System.Drawing.Color.Transparent
        Me.lblHeightOffsetX.Name = "lblHeightOffsetX"
        '
        'pnlHeightOffsetY
        '
        resources.ApplyResources(Me.pnlHeightOffsetY, "pnlHeightOffsetY")
        Me.pnlHeightOffsetY.Controls.Add(Me.cbxHeightOffsetTypeY)
        Me.pnlHeightOffsetY.Controls.Add(Me.Line3D11)
        Me.pnlHeightOffsetY.Controls.Add(Me.txtHeightOffsetWidthY)
        Me.pnlHeightOffsetY.Controls.Add(Me.lblHeightOffsetWidthY)
        Me.pnlHeightOffsetY.Controls.Add(Me.lblHeightOffsetY)
        Me.pnlHeightOffsetY.Name = "pnlHeightOffsetY"
        '
        'cbxHeightOffsetTypeY
        '
        resources.ApplyResources(Me.cbxHeightOffsetTypeY, "cbxHeightOffsetTypeY")
        Me.cbxHeightOffsetTypeY.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cbxHeightOffsetTypeY.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxHeightOffsetTypeY.DropDownWidth = 200
        Me.cbxHeightOffsetTypeY.FormattingEnabled = True
        Me.cbxHeightOffsetTypeY.ImageList = Me.HeightOffsetTypeImageList
        Me.cbxHeightOffsetTypeY.Name = "cbxHeightOffsetTypeY"
        '
        'Line3D11
        '
        resources.ApplyResources(Me.Line3D11, "Line3D11")
        Me.Line3D11.Color1 = System.Drawing.Color.Gray
        Me.Line3D11.Color2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Line3D11.Name = "Line3D11"
        Me.Line3D11.TabStop = False
        '
        'txtHeightOffsetWidthY
        '
        resources.ApplyResources(Me.txtHeightOffsetWidthY, "txtHeightOffsetWidthY")
        Me.txtHeightOffsetWidthY.Name = "txtHeightOffsetWidthY"
        Me.txtHeightOffsetWidthY.Value = 0.0R
        Me.txtHeightOffsetWidthY.ValueType = SellaVia.Windows.NumEditNL.EditType.Double
        '
        'lblHeightOffsetWidthY
        '
        resources.ApplyResources(Me.lblHeightOffsetWidthY, "lblHeightOffsetWidthY")
        Me.lblHeightOffsetWidthY.BackColor = System.Drawing.Color.Transparent
        Me.lblHeightOffsetWidthY.Name = "lblHeightOffsetWidthY"
        '
        'lblHeightOffsetY
        '
        resources.ApplyResources(Me.lblHeightOffsetY, "lblHeightOffsetY")
        Me.lblHeightOffsetY.BackColor = System.Drawing.Color.Transparent
        Me.lblHeightOffsetY.Name = "lblHeightOffsetY"
        '
        'pnlBearingType
        '
        resources.ApplyResources(Me.pnlBearingType, "pnlBearingType")
        Me.pnlBearingType.BackColor = System.Drawing.Color.Transparent
        Me.pnlBearingType.Controls.Add(Me.Line3D1)
        Me.pnlBearingType.Controls.Add(Me.Label1)
        Me.pnlBearingType.Controls.Add(Me.BearingPieceTypeComboBox)
        Me.pnlBearingType.Controls.Add(Me.SupportTypeImageCombo)
        Me.pnlBearingType.Name = "pnlBearingType"
        '
        'Line3D1
        '
        resources.ApplyResources(Me.Line3D1, "Line3D1")
        Me.Line3D1.Color1 = System.Drawing.Color.Gray
        Me.Line3D1.Color2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Line3D1.Name = "Line3D1"
        Me.Line3D1.TabStop = False
        '
        'frmBearing
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlBearingType)
        Me.Controls.Add(Me.pnlHeightOffsetY)
        Me.Controls.Add(Me.pnlHeightOffset)
        Me.Controls.Add(Me.EdgeElementLengthPanel)
        Me.Controls.Add(Me.pnlNotchInput)
        Me.Controls.Add(Me.ExtraCase3Panel)
        Me.Controls.Add(Me.ExtraCase4Panel)
        Me.Controls.Add(Me.ExtraCase6Panel)
        Me.Controls.Add(Me.ExtraCase5Panel)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "frmBearing"
        Me.pnlNotchInput.ResumeLayout(False)
        Me.pnlNotchInput.PerformLayout()
        Me.ExtraCase3Panel.ResumeLayout(False)
        Me.ExtraCase3Panel.PerformLayout()
        Me.ExtraCase4Panel.ResumeLayout(False)
        Me.ExtraCase4Panel.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ExtraCase6Panel.ResumeLayout(False)
        Me.ExtraCase6Panel.PerformLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ExtraCase5Panel.ResumeLayout(False)
        Me.ExtraCase5Panel.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.BearingTabPage.ResumeLayout(False)
        Me.BearingTabBackgroundPanel.ResumeLayout(False)
        Me.BearingGroupBox.ResumeLayout(False)
        Me.BearingContainerPanel.ResumeLayout(False)
        Me.BearingPanel.ResumeLayout(False)
        Me.YBearingPanel.ResumeLayout(False)
        Me.YBearingPanel.PerformLayout()
        CType(Me.YBearingDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XBearingPanel.ResumeLayout(False)
        Me.XBearingPanel.PerformLayout()
        CType(Me.XBearingDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.EdgeElementLengthPanel.ResumeLayout(False)
        Me.EdgeElementLengthPanel.PerformLayout()
        Me.pnlHeightOffset.ResumeLayout(False)
        Me.pnlHeightOffset.PerformLayout()
        Me.pnlHeightOffsetY.ResumeLayout(False)
        Me.pnlHeightOffsetY.PerformLayout()
        Me.pnlBearingType.ResumeLayout(False)
        Me.pnlBearingType.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
