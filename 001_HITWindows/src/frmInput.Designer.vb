Partial Class frmInput
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInput))
        ButtonImageList = New System.Windows.Forms.ImageList(components)
        DesignCodeImageList = New System.Windows.Forms.ImageList(components)
        ReceivePositionButton = New System.Windows.Forms.Button()
        CalculationButton = New System.Windows.Forms.Button()
        ButtonPanel = New System.Windows.Forms.Panel()
        TabControl1 = New System.Windows.Forms.TabControl()
        CommonTabPage = New System.Windows.Forms.TabPage()
        Tab1BackgroundPanel = New System.Windows.Forms.Panel()
        CommonContinueButton = New System.Windows.Forms.Button()
        GeneralGroupBox = New System.Windows.Forms.GroupBox()
        ElementsPanel = New System.Windows.Forms.Panel()
        ElementsSubPanel = New System.Windows.Forms.Panel()
        Panel4 = New System.Windows.Forms.Panel()
        lbNonContinuousBearing = New System.Windows.Forms.Label()
        pbCornerElements = New System.Windows.Forms.PictureBox()
        chkbxUseEdgeInfills = New System.Windows.Forms.CheckBox()
        chkbxArrangeInfills = New System.Windows.Forms.CheckBox()
        Line3D5 = New SellaVia.Windows.Line3D()
        CustomFitAtLoggiaSidesPanel = New System.Windows.Forms.Panel()
        CustomFitAtLoggiaSidesCheckBox = New System.Windows.Forms.CheckBox()
        Panel3 = New System.Windows.Forms.Panel()
        ElementsEndlessRadioButton = New System.Windows.Forms.RadioButton()
        ElemensCustomFitRadioButton = New System.Windows.Forms.RadioButton()
        ElementsInfillsCheckBox = New System.Windows.Forms.CheckBox()
        Elements25cmCheckBox = New System.Windows.Forms.CheckBox()
        Elements50cmCheckBox = New System.Windows.Forms.CheckBox()
        Elements100cmCheckBox = New System.Windows.Forms.CheckBox()
        SortingPanel = New System.Windows.Forms.Panel()
        lblSorting = New System.Windows.Forms.Label()
        ElementSortingCombobox = New System.Windows.Forms.ComboBox()
        SpringConstantPanel = New System.Windows.Forms.Panel()
        Line3D4 = New SellaVia.Windows.Line3D()
        InfiniteButton = New System.Windows.Forms.Button()
        SpringConstantWizardButton = New System.Windows.Forms.Button()
        CmNumEditNL = New SellaVia.Windows.NumEditNL()
        CmIndexLabel = New SellaVia.Windows.IndexLabel()
        CvzIndexLabel = New SellaVia.Windows.IndexLabel()
        CvzNumEditNL = New SellaVia.Windows.NumEditNL()
        SpringConstantLabel = New System.Windows.Forms.Label()
        SpringConstantFreeRadioButton = New System.Windows.Forms.RadioButton()
        SpringConstantDefaultRadioButton = New System.Windows.Forms.RadioButton()
        Panel2 = New System.Windows.Forms.Panel()
        MaxUtilizationIndexLabelNumEditNL = New SellaVia.Windows.NumEditNL()
        MaxUtilizationIndexLabel = New SellaVia.Windows.IndexLabel()
        ConcreteSlabComboBox = New System.Windows.Forms.ComboBox()
        ConcreteSlabLabel = New SellaVia.Windows.IndexLabel()
        Case3PreselectionLabel = New System.Windows.Forms.Label()
        Case3PreselectionComboBox = New System.Windows.Forms.ComboBox()
        Line3D3 = New SellaVia.Windows.Line3D()
        CutOptimizingLabel = New System.Windows.Forms.Label()
        CutOptimizingComboBox = New System.Windows.Forms.ComboBox()
        TypeOfSlabComboBox = New System.Windows.Forms.ComboBox()
        FireProtectionComboBox = New System.Windows.Forms.ComboBox()
        ConcreteComboBox = New System.Windows.Forms.ComboBox()
        ConcreteLabel = New SellaVia.Windows.IndexLabel()
        TypeOfSlabLabel = New System.Windows.Forms.Label()
        FireProtectionLabel = New System.Windows.Forms.Label()
        Panel1 = New System.Windows.Forms.Panel()
        DesignCodeComboBox = New System.Windows.Forms.ImageCombo()
        CountNumEdit = New SellaVia.Windows.NumEditNL()
        Label1 = New System.Windows.Forms.Label()
        Line3D2 = New SellaVia.Windows.Line3D()
        PositionLabel = New System.Windows.Forms.Label()
        CountLabel = New System.Windows.Forms.Label()
        PositionTextBox = New System.Windows.Forms.TextBox()
        CommentTextBox = New System.Windows.Forms.TextBox()
        Line3D1 = New SellaVia.Windows.Line3D()
        CommentLabel = New System.Windows.Forms.Label()
        GeometryTabPage = New System.Windows.Forms.TabPage()
        Tab2BackgroundPanel = New System.Windows.Forms.Panel()
        GeometryContinueButton = New System.Windows.Forms.Button()
        GeometryBackButton = New System.Windows.Forms.Button()
        GeometryGroupBox = New System.Windows.Forms.GroupBox()
        NoseContainerPanel = New System.Windows.Forms.Panel()
        GeoSlabContainerPanel = New System.Windows.Forms.Panel()
        hHitContainerPanel = New System.Windows.Forms.Panel()
        LoadsTabPage = New System.Windows.Forms.TabPage()
        Tab3BackgroundPanel = New System.Windows.Forms.Panel()
        LoadsContinueButton = New System.Windows.Forms.Button()
        LoadsBackButton = New System.Windows.Forms.Button()
        LoadsGroupBox = New System.Windows.Forms.GroupBox()
        LoadsContainerPanel = New System.Windows.Forms.Panel()
        TabPanel = New System.Windows.Forms.Panel()
        ConcreteSlabContainerPanel = New System.Windows.Forms.Panel()
        ConcreteContainerPanel = New System.Windows.Forms.Panel()
        FireProtectionContainerPanel = New System.Windows.Forms.Panel()
        TypeOfSlabContainerPanel = New System.Windows.Forms.Panel()
        CutOptimizingContainerPanel = New System.Windows.Forms.Panel()
        Case3PreselectionContainerPanel = New System.Windows.Forms.Panel()
        Statisfy1_3VrdContainerPanel = New System.Windows.Forms.Panel()
        MaxUtilizationContainerPanel = New System.Windows.Forms.Panel()
        Panel2BottomLineContainerPanel = New System.Windows.Forms.Panel()
        cbx_statisfy1_3Vrd = New HIT.Windows._1_3_VRd_Control()
        ButtonPanel.SuspendLayout()
        TabControl1.SuspendLayout()
        CommonTabPage.SuspendLayout()
        Tab1BackgroundPanel.SuspendLayout()
        GeneralGroupBox.SuspendLayout()
        ElementsPanel.SuspendLayout()
        ElementsSubPanel.SuspendLayout()
        Panel4.SuspendLayout()
        CType(pbCornerElements, System.ComponentModel.ISupportInitialize).BeginInit()
        CustomFitAtLoggiaSidesPanel.SuspendLayout()
        Panel3.SuspendLayout()
        SortingPanel.SuspendLayout()
        SpringConstantPanel.SuspendLayout()
        Panel2.SuspendLayout()
        Panel1.SuspendLayout()
        GeometryTabPage.SuspendLayout()
        Tab2BackgroundPanel.SuspendLayout()
        GeometryGroupBox.SuspendLayout()
        LoadsTabPage.SuspendLayout()
        Tab3BackgroundPanel.SuspendLayout()
        LoadsGroupBox.SuspendLayout()
        TabPanel.SuspendLayout()
        ConcreteSlabContainerPanel.SuspendLayout()
        ConcreteContainerPanel.SuspendLayout()
        FireProtectionContainerPanel.SuspendLayout()
        TypeOfSlabContainerPanel.SuspendLayout()
        CutOptimizingContainerPanel.SuspendLayout()
        Case3PreselectionContainerPanel.SuspendLayout()
        Statisfy1_3VrdContainerPanel.SuspendLayout()
        MaxUtilizationContainerPanel.SuspendLayout()
        Panel2BottomLineContainerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonImageList
        '
        ButtonImageList.ImageStream = CType(resources.GetObject("ButtonImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        ButtonImageList.TransparentColor = System.Drawing.Color.White
        ButtonImageList.Images.SetKeyName(0, "Infinite.png")
        ButtonImageList.Images.SetKeyName(1, "wizard.png")
        '
        'DesignCodeImageList
        '
        DesignCodeImageList.ImageStream = CType(resources.GetObject("DesignCodeImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        DesignCodeImageList.TransparentColor = System.Drawing.Color.Transparent
        DesignCodeImageList.Images.SetKeyName(0, "")
        DesignCodeImageList.Images.SetKeyName(1, "Niederlande 16x12.bmp")
        DesignCodeImageList.Images.SetKeyName(2, "Polen 16x12 schmal.bmp")
        DesignCodeImageList.Images.SetKeyName(3, "CSR 16x12 schmal.bmp")
        DesignCodeImageList.Images.SetKeyName(4, "Österreich 16x12 schmal.bmp")
        DesignCodeImageList.Images.SetKeyName(5, "")
        DesignCodeImageList.Images.SetKeyName(6, "GBR 16x12 schmal.bmp")
        DesignCodeImageList.Images.SetKeyName(7, "Sweden 16x12 schmal.bmp")
        DesignCodeImageList.Images.SetKeyName(8, "Belgien 16x12 schmal.bmp")
        DesignCodeImageList.Images.SetKeyName(9, "")
        DesignCodeImageList.Images.SetKeyName(10, "us.png")
        DesignCodeImageList.Images.SetKeyName(11, "EU.bmp")
        '
        'ReceivePositionButton
        '
        resources.ApplyResources(ReceivePositionButton, "ReceivePositionButton")
        ReceivePositionButton.Name = "ReceivePositionButton"
        ReceivePositionButton.UseVisualStyleBackColor = True
        '
        'CalculationButton
        '
        resources.ApplyResources(CalculationButton, "CalculationButton")
        CalculationButton.Name = "CalculationButton"
        CalculationButton.UseVisualStyleBackColor = True
        '
        'ButtonPanel
        '
        ButtonPanel.BackColor = System.Drawing.SystemColors.Control
        ButtonPanel.Controls.Add(CalculationButton)
        ButtonPanel.Controls.Add(ReceivePositionButton)
        resources.ApplyResources(ButtonPanel, "ButtonPanel")
        ButtonPanel.Name = "ButtonPanel"
        '
        'TabControl1
        '
        TabControl1.Controls.Add(CommonTabPage)
        TabControl1.Controls.Add(GeometryTabPage)
        TabControl1.Controls.Add(LoadsTabPage)
        resources.ApplyResources(TabControl1, "TabControl1")
        TabControl1.Name = "TabControl1"
        TabControl1.SelectedIndex = 0
        '
        'CommonTabPage
        '
        CommonTabPage.Controls.Add(Tab1BackgroundPanel)
        resources.ApplyResources(CommonTabPage, "CommonTabPage")
        CommonTabPage.Name = "CommonTabPage"
        CommonTabPage.UseVisualStyleBackColor = True
        '
        'Tab1BackgroundPanel
        '
        Tab1BackgroundPanel.Controls.Add(CommonContinueButton)
        Tab1BackgroundPanel.Controls.Add(GeneralGroupBox)
        resources.ApplyResources(Tab1BackgroundPanel, "Tab1BackgroundPanel")
        Tab1BackgroundPanel.Name = "Tab1BackgroundPanel"
        '
        'CommonContinueButton
        '
        resources.ApplyResources(CommonContinueButton, "CommonContinueButton")
        CommonContinueButton.Name = "CommonContinueButton"
        CommonContinueButton.Tag = "continue"
        '
        'GeneralGroupBox
        '
        resources.ApplyResources(GeneralGroupBox, "GeneralGroupBox")
        GeneralGroupBox.Controls.Add(ElementsPanel)
        GeneralGroupBox.Controls.Add(SpringConstantPanel)
        GeneralGroupBox.Controls.Add(Panel2)
        GeneralGroupBox.Controls.Add(Panel1)
        GeneralGroupBox.Name = "GeneralGroupBox"
        GeneralGroupBox.TabStop = False
        '
        'ElementsPanel
        '
        ElementsPanel.Controls.Add(ElementsSubPanel)
        ElementsPanel.Controls.Add(SortingPanel)
        resources.ApplyResources(ElementsPanel, "ElementsPanel")
        ElementsPanel.Name = "ElementsPanel"
        '
        'ElementsSubPanel
        '
        ElementsSubPanel.Controls.Add(Panel4)
        ElementsSubPanel.Controls.Add(CustomFitAtLoggiaSidesPanel)
        ElementsSubPanel.Controls.Add(Panel3)
        resources.ApplyResources(ElementsSubPanel, "ElementsSubPanel")
        ElementsSubPanel.Name = "ElementsSubPanel"
        '
        'Panel4
        '
        Panel4.Controls.Add(lbNonContinuousBearing)
        Panel4.Controls.Add(pbCornerElements)
        Panel4.Controls.Add(chkbxUseEdgeInfills)
        Panel4.Controls.Add(chkbxArrangeInfills)
        Panel4.Controls.Add(Line3D5)
        resources.ApplyResources(Panel4, "Panel4")
        Panel4.Name = "Panel4"
        '
        'lbNonContinuousBearing
        '
        resources.ApplyResources(lbNonContinuousBearing, "lbNonContinuousBearing")
        lbNonContinuousBearing.BackColor = System.Drawing.Color.Transparent
        lbNonContinuousBearing.Name = "lbNonContinuousBearing"
        '
        'pbCornerElements
        '
        pbCornerElements.Image = Global.HIT.Windows.My.Resources.Resources.Cornerfill
        resources.ApplyResources(pbCornerElements, "pbCornerElements")
        pbCornerElements.Name = "pbCornerElements"
        pbCornerElements.TabStop = False
        '
        'chkbxUseEdgeInfills
        '
        resources.ApplyResources(chkbxUseEdgeInfills, "chkbxUseEdgeInfills")
        chkbxUseEdgeInfills.Name = "chkbxUseEdgeInfills"
        chkbxUseEdgeInfills.UseVisualStyleBackColor = True
        '
        'chkbxArrangeInfills
        '
        resources.ApplyResources(chkbxArrangeInfills, "chkbxArrangeInfills")
        chkbxArrangeInfills.Name = "chkbxArrangeInfills"
        chkbxArrangeInfills.UseVisualStyleBackColor = True
        '
        'Line3D5
        '
        resources.ApplyResources(Line3D5, "Line3D5")
        Line3D5.Color1 = System.Drawing.Color.Gray
        Line3D5.Color2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Line3D5.Name = "Line3D5"
        Line3D5.TabStop = False
        '
        'CustomFitAtLoggiaSidesPanel
        '
        resources.ApplyResources(CustomFitAtLoggiaSidesPanel, "CustomFitAtLoggiaSidesPanel")
        CustomFitAtLoggiaSidesPanel.Controls.Add(CustomFitAtLoggiaSidesCheckBox)
        CustomFitAtLoggiaSidesPanel.Name = "CustomFitAtLoggiaSidesPanel"
        '
        'CustomFitAtLoggiaSidesCheckBox
        '
        resources.ApplyResources(CustomFitAtLoggiaSidesCheckBox, "CustomFitAtLoggiaSidesCheckBox")
        CustomFitAtLoggiaSidesCheckBox.Name = "CustomFitAtLoggiaSidesCheckBox"
        CustomFitAtLoggiaSidesCheckBox.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Panel3.Controls.Add(ElementsEndlessRadioButton)
        Panel3.Controls.Add(ElemensCustomFitRadioButton)
        Panel3.Controls.Add(ElementsInfillsCheckBox)
        Panel3.Controls.Add(Elements25cmCheckBox)
        Panel3.Controls.Add(Elements50cmCheckBox)
        Panel3.Controls.Add(Elements100cmCheckBox)
        resources.ApplyResources(Panel3, "Panel3")
        Panel3.Name = "Panel3"
        '
        'ElementsEndlessRadioButton
        '
        resources.ApplyResources(ElementsEndlessRadioButton, "ElementsEndlessRadioButton")
        ElementsEndlessRadioButton.Name = "ElementsEndlessRadioButton"
        ElementsEndlessRadioButton.TabStop = True
        ElementsEndlessRadioButton.UseVisualStyleBackColor = True
        '
        'ElemensCustomFitRadioButton
        '
        resources.ApplyResources(ElemensCustomFitRadioButton, "ElemensCustomFitRadioButton")
        ElemensCustomFitRadioButton.Name = "ElemensCustomFitRadioButton"
        ElemensCustomFitRadioButton.TabStop = True
        ElemensCustomFitRadioButton.UseVisualStyleBackColor = True
        '
        'ElementsInfillsCheckBox
        '
        resources.ApplyResources(ElementsInfillsCheckBox, "ElementsInfillsCheckBox")
        ElementsInfillsCheckBox.Name = "ElementsInfillsCheckBox"
        ElementsInfillsCheckBox.UseVisualStyleBackColor = True
        '
        'Elements25cmCheckBox
        '
        Elements25cmCheckBox.AutoCheck = False
        resources.ApplyResources(Elements25cmCheckBox, "Elements25cmCheckBox")
        Elements25cmCheckBox.Name = "Elements25cmCheckBox"
        Elements25cmCheckBox.UseVisualStyleBackColor = True
        '
        'Elements50cmCheckBox
        '
        Elements50cmCheckBox.AutoCheck = False
        resources.ApplyResources(Elements50cmCheckBox, "Elements50cmCheckBox")
        Elements50cmCheckBox.Name = "Elements50cmCheckBox"
        Elements50cmCheckBox.UseVisualStyleBackColor = True
        '
        'Elements100cmCheckBox
        '
        Elements100cmCheckBox.AutoCheck = False
        resources.ApplyResources(Elements100cmCheckBox, "Elements100cmCheckBox")
        Elements100cmCheckBox.Name = "Elements100cmCheckBox"
        Elements100cmCheckBox.UseVisualStyleBackColor = True
        '
        'SortingPanel
        '
        SortingPanel.Controls.Add(lblSorting)
        SortingPanel.Controls.Add(ElementSortingCombobox)
        resources.ApplyResources(SortingPanel, "SortingPanel")
        SortingPanel.Name = "SortingPanel"
        '
        'lblSorting
        '
        resources.ApplyResources(lblSorting, "lblSorting")
        lblSorting.Name = "lblSorting"
        '
        'ElementSortingCombobox
        '
        resources.ApplyResources(ElementSortingCombobox, "ElementSortingCombobox")
        ElementSortingCombobox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        ElementSortingCombobox.FormattingEnabled = True
        ElementSortingCombobox.Name = "ElementSortingCombobox"
        '
        'SpringConstantPanel
        '
        SpringConstantPanel.Controls.Add(Line3D4)
        SpringConstantPanel.Controls.Add(InfiniteButton)
        SpringConstantPanel.Controls.Add(SpringConstantWizardButton)
        SpringConstantPanel.Controls.Add(CmNumEditNL)
        SpringConstantPanel.Controls.Add(CmIndexLabel)
        SpringConstantPanel.Controls.Add(CvzIndexLabel)
        SpringConstantPanel.Controls.Add(CvzNumEditNL)
        SpringConstantPanel.Controls.Add(SpringConstantLabel)
        SpringConstantPanel.Controls.Add(SpringConstantFreeRadioButton)
        SpringConstantPanel.Controls.Add(SpringConstantDefaultRadioButton)
        resources.ApplyResources(SpringConstantPanel, "SpringConstantPanel")
        SpringConstantPanel.Name = "SpringConstantPanel"
        '
        'Line3D4
        '
        resources.ApplyResources(Line3D4, "Line3D4")
        Line3D4.Color1 = System.Drawing.Color.Gray
        Line3D4.Color2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Line3D4.Name = "Line3D4"
        Line3D4.TabStop = False
        '
        'InfiniteButton
        '
        resources.ApplyResources(InfiniteButton, "InfiniteButton")
        InfiniteButton.ImageList = ButtonImageList
        InfiniteButton.Name = "InfiniteButton"
        InfiniteButton.UseVisualStyleBackColor = True
        '
        'SpringConstantWizardButton
        '
        resources.ApplyResources(SpringConstantWizardButton, "SpringConstantWizardButton")
        SpringConstantWizardButton.ImageList = ButtonImageList
        SpringConstantWizardButton.Name = "SpringConstantWizardButton"
        SpringConstantWizardButton.UseVisualStyleBackColor = True
        '
        'CmNumEditNL
        '
        resources.ApplyResources(CmNumEditNL, "CmNumEditNL")
        CmNumEditNL.Name = "CmNumEditNL"
        CmNumEditNL.Value = 0R
        CmNumEditNL.ValueType = SellaVia.Windows.NumEditNL.EditType.Void
        '
        'CmIndexLabel
        '
        resources.ApplyResources(CmIndexLabel, "CmIndexLabel")
        CmIndexLabel.BackColor = System.Drawing.Color.Transparent
        CmIndexLabel.Name = "CmIndexLabel"
        CmIndexLabel.TabStop = False
        '
        'CvzIndexLabel
        '
        resources.ApplyResources(CvzIndexLabel, "CvzIndexLabel")
        CvzIndexLabel.BackColor = System.Drawing.Color.Transparent
        CvzIndexLabel.Name = "CvzIndexLabel"
        CvzIndexLabel.TabStop = False
        '
        'CvzNumEditNL
        '
        resources.ApplyResources(CvzNumEditNL, "CvzNumEditNL")
        CvzNumEditNL.Name = "CvzNumEditNL"
        CvzNumEditNL.Value = 0R
        CvzNumEditNL.ValueType = SellaVia.Windows.NumEditNL.EditType.Void
        '
        'SpringConstantLabel
        '
        resources.ApplyResources(SpringConstantLabel, "SpringConstantLabel")
        SpringConstantLabel.Name = "SpringConstantLabel"
        '
        'SpringConstantFreeRadioButton
        '
        resources.ApplyResources(SpringConstantFreeRadioButton, "SpringConstantFreeRadioButton")
        SpringConstantFreeRadioButton.Name = "SpringConstantFreeRadioButton"
        SpringConstantFreeRadioButton.TabStop = True
        SpringConstantFreeRadioButton.UseVisualStyleBackColor = True
        '
        'SpringConstantDefaultRadioButton
        '
        resources.ApplyResources(SpringConstantDefaultRadioButton, "SpringConstantDefaultRadioButton")
        SpringConstantDefaultRadioButton.Name = "SpringConstantDefaultRadioButton"
        SpringConstantDefaultRadioButton.TabStop = True
        SpringConstantDefaultRadioButton.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Panel2.Controls.Add(Panel2BottomLineContainerPanel)
        Panel2.Controls.Add(MaxUtilizationContainerPanel)
        Panel2.Controls.Add(Statisfy1_3VrdContainerPanel)
        Panel2.Controls.Add(Case3PreselectionContainerPanel)
        Panel2.Controls.Add(CutOptimizingContainerPanel)
        Panel2.Controls.Add(TypeOfSlabContainerPanel)
        Panel2.Controls.Add(FireProtectionContainerPanel)
        Panel2.Controls.Add(ConcreteContainerPanel)
        Panel2.Controls.Add(ConcreteSlabContainerPanel)
        resources.ApplyResources(Panel2, "Panel2")
        Panel2.Name = "Panel2"
        '
        'MaxUtilizationIndexLabelNumEditNL
        '
        resources.ApplyResources(MaxUtilizationIndexLabelNumEditNL, "MaxUtilizationIndexLabelNumEditNL")
        MaxUtilizationIndexLabelNumEditNL.Name = "MaxUtilizationIndexLabelNumEditNL"
        MaxUtilizationIndexLabelNumEditNL.Value = 100.0R
        MaxUtilizationIndexLabelNumEditNL.ValueType = SellaVia.Windows.NumEditNL.EditType.Void
        '
        'MaxUtilizationIndexLabel
        '
        resources.ApplyResources(MaxUtilizationIndexLabel, "MaxUtilizationIndexLabel")
        MaxUtilizationIndexLabel.BackColor = System.Drawing.Color.Transparent
        MaxUtilizationIndexLabel.Name = "MaxUtilizationIndexLabel"
        '
        'ConcreteSlabComboBox
        '
        resources.ApplyResources(ConcreteSlabComboBox, "ConcreteSlabComboBox")
        ConcreteSlabComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        ConcreteSlabComboBox.FormattingEnabled = True
        ConcreteSlabComboBox.Name = "ConcreteSlabComboBox"
        '
        'ConcreteSlabLabel
        '
        resources.ApplyResources(ConcreteSlabLabel, "ConcreteSlabLabel")
        ConcreteSlabLabel.BackColor = System.Drawing.Color.Transparent
        ConcreteSlabLabel.Name = "ConcreteSlabLabel"
        '
        'Case3PreselectionLabel
        '
        resources.ApplyResources(Case3PreselectionLabel, "Case3PreselectionLabel")
        Case3PreselectionLabel.Name = "Case3PreselectionLabel"
        '
        'Case3PreselectionComboBox
        '
        resources.ApplyResources(Case3PreselectionComboBox, "Case3PreselectionComboBox")
        Case3PreselectionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Case3PreselectionComboBox.FormattingEnabled = True
        Case3PreselectionComboBox.Name = "Case3PreselectionComboBox"
        '
        'Line3D3
        '
        resources.ApplyResources(Line3D3, "Line3D3")
        Line3D3.Color1 = System.Drawing.Color.Gray
        Line3D3.Color2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Line3D3.Name = "Line3D3"
        Line3D3.TabStop = False
        '
        'CutOptimizingLabel
        '
        resources.ApplyResources(CutOptimizingLabel, "CutOptimizingLabel")
        CutOptimizingLabel.Name = "CutOptimizingLabel"
        '
        'CutOptimizingComboBox
        '
        resources.ApplyResources(CutOptimizingComboBox, "CutOptimizingComboBox")
        CutOptimizingComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        CutOptimizingComboBox.FormattingEnabled = True
        CutOptimizingComboBox.Name = "CutOptimizingComboBox"
        '
        'TypeOfSlabComboBox
        '
        resources.ApplyResources(TypeOfSlabComboBox, "TypeOfSlabComboBox")
        TypeOfSlabComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        TypeOfSlabComboBox.FormattingEnabled = True
        TypeOfSlabComboBox.Name = "TypeOfSlabComboBox"
        '
        'FireProtectionComboBox
        '
        resources.ApplyResources(FireProtectionComboBox, "FireProtectionComboBox")
        FireProtectionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        FireProtectionComboBox.FormattingEnabled = True
        FireProtectionComboBox.Name = "FireProtectionComboBox"
        '
        'ConcreteComboBox
        '
        resources.ApplyResources(ConcreteComboBox, "ConcreteComboBox")
        ConcreteComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        ConcreteComboBox.FormattingEnabled = True
        ConcreteComboBox.Name = "ConcreteComboBox"
        '
        'ConcreteLabel
        '
        resources.ApplyResources(ConcreteLabel, "ConcreteLabel")
        ConcreteLabel.BackColor = System.Drawing.Color.Transparent
        ConcreteLabel.Name = "ConcreteLabel"
        '
        'TypeOfSlabLabel
        '
        resources.ApplyResources(TypeOfSlabLabel, "TypeOfSlabLabel")
        TypeOfSlabLabel.Name = "TypeOfSlabLabel"
        '
        'FireProtectionLabel
        '
        resources.ApplyResources(FireProtectionLabel, "FireProtectionLabel")
        FireProtectionLabel.Name = "FireProtectionLabel"
        '
        'Panel1
        '
        Panel1.Controls.Add(DesignCodeComboBox)
        Panel1.Controls.Add(CountNumEdit)
        Panel1.Controls.Add(Label1)
        Panel1.Controls.Add(Line3D2)
        Panel1.Controls.Add(PositionLabel)
        Panel1.Controls.Add(CountLabel)
        Panel1.Controls.Add(PositionTextBox)
        Panel1.Controls.Add(CommentTextBox)
        Panel1.Controls.Add(Line3D1)
        Panel1.Controls.Add(CommentLabel)
        resources.ApplyResources(Panel1, "Panel1")
        Panel1.Name = "Panel1"
        '
        'DesignCodeComboBox
        '
        resources.ApplyResources(DesignCodeComboBox, "DesignCodeComboBox")
        DesignCodeComboBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        DesignCodeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        DesignCodeComboBox.DropDownWidth = 200
        DesignCodeComboBox.ImageList = DesignCodeImageList
        DesignCodeComboBox.Name = "DesignCodeComboBox"
        '
        'CountNumEdit
        '
        resources.ApplyResources(CountNumEdit, "CountNumEdit")
        CountNumEdit.Name = "CountNumEdit"
        CountNumEdit.Value = 1.0R
        CountNumEdit.ValueType = SellaVia.Windows.NumEditNL.EditType.Void
        '
        'Label1
        '
        resources.ApplyResources(Label1, "Label1")
        Label1.Name = "Label1"
        '
        'Line3D2
        '
        resources.ApplyResources(Line3D2, "Line3D2")
        Line3D2.Color1 = System.Drawing.Color.Gray
        Line3D2.Color2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Line3D2.Name = "Line3D2"
        Line3D2.TabStop = False
        '
        'PositionLabel
        '
        resources.ApplyResources(PositionLabel, "PositionLabel")
        PositionLabel.Name = "PositionLabel"
        '
        'CountLabel
        '
        resources.ApplyResources(CountLabel, "CountLabel")
        CountLabel.Name = "CountLabel"
        '
        'PositionTextBox
        '
        resources.ApplyResources(PositionTextBox, "PositionTextBox")
        PositionTextBox.Name = "PositionTextBox"
        '
        'CommentTextBox
        '
        resources.ApplyResources(CommentTextBox, "CommentTextBox")
        CommentTextBox.Name = "CommentTextBox"
        '
        'Line3D1
        '
        resources.ApplyResources(Line3D1, "Line3D1")
        Line3D1.Color1 = System.Drawing.Color.Gray
        Line3D1.Color2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Line3D1.Name = "Line3D1"
        Line3D1.TabStop = False
        '
        'CommentLabel
        '
        resources.ApplyResources(CommentLabel, "CommentLabel")
        CommentLabel.Name = "CommentLabel"
        '
        'GeometryTabPage
        '
        GeometryTabPage.Controls.Add(Tab2BackgroundPanel)
        resources.ApplyResources(GeometryTabPage, "GeometryTabPage")
        GeometryTabPage.Name = "GeometryTabPage"
        GeometryTabPage.UseVisualStyleBackColor = True
        '
        'Tab2BackgroundPanel
        '
        Tab2BackgroundPanel.Controls.Add(GeometryContinueButton)
        Tab2BackgroundPanel.Controls.Add(GeometryBackButton)
        Tab2BackgroundPanel.Controls.Add(GeometryGroupBox)
        resources.ApplyResources(Tab2BackgroundPanel, "Tab2BackgroundPanel")
        Tab2BackgroundPanel.Name = "Tab2BackgroundPanel"
        '
        'GeometryContinueButton
        '
        resources.ApplyResources(GeometryContinueButton, "GeometryContinueButton")
        GeometryContinueButton.Name = "GeometryContinueButton"
        GeometryContinueButton.Tag = "continue"
        '
        'GeometryBackButton
        '
        resources.ApplyResources(GeometryBackButton, "GeometryBackButton")
        GeometryBackButton.Name = "GeometryBackButton"
        GeometryBackButton.Tag = "back"
        '
        'GeometryGroupBox
        '
        resources.ApplyResources(GeometryGroupBox, "GeometryGroupBox")
        GeometryGroupBox.Controls.Add(NoseContainerPanel)
        GeometryGroupBox.Controls.Add(GeoSlabContainerPanel)
        GeometryGroupBox.Controls.Add(hHitContainerPanel)
        GeometryGroupBox.Name = "GeometryGroupBox"
        GeometryGroupBox.TabStop = False
        '
        'NoseContainerPanel
        '
        NoseContainerPanel.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(NoseContainerPanel, "NoseContainerPanel")
        NoseContainerPanel.Name = "NoseContainerPanel"
        '
        'GeoSlabContainerPanel
        '
        resources.ApplyResources(GeoSlabContainerPanel, "GeoSlabContainerPanel")
        GeoSlabContainerPanel.Name = "GeoSlabContainerPanel"
        '
        'hHitContainerPanel
        '
        resources.ApplyResources(hHitContainerPanel, "hHitContainerPanel")
        hHitContainerPanel.Name = "hHitContainerPanel"
        '
        'LoadsTabPage
        '
        LoadsTabPage.Controls.Add(Tab3BackgroundPanel)
        resources.ApplyResources(LoadsTabPage, "LoadsTabPage")
        LoadsTabPage.Name = "LoadsTabPage"
        LoadsTabPage.UseVisualStyleBackColor = True
        '
        'Tab3BackgroundPanel
        '
        Tab3BackgroundPanel.Controls.Add(LoadsContinueButton)
        Tab3BackgroundPanel.Controls.Add(LoadsBackButton)
        Tab3BackgroundPanel.Controls.Add(LoadsGroupBox)
        resources.ApplyResources(Tab3BackgroundPanel, "Tab3BackgroundPanel")
        Tab3BackgroundPanel.Name = "Tab3BackgroundPanel"
        '
        'LoadsContinueButton
        '
        resources.ApplyResources(LoadsContinueButton, "LoadsContinueButton")
        LoadsContinueButton.Name = "LoadsContinueButton"
        LoadsContinueButton.Tag = "continue"
        '
        'LoadsBackButton
        '
        resources.ApplyResources(LoadsBackButton, "LoadsBackButton")
        LoadsBackButton.Name = "LoadsBackButton"
        LoadsBackButton.Tag = "back"
        '
        'LoadsGroupBox
        '
        resources.ApplyResources(LoadsGroupBox, "LoadsGroupBox")
        LoadsGroupBox.Controls.Add(LoadsContainerPanel)
        LoadsGroupBox.Name = "LoadsGroupBox"
        LoadsGroupBox.TabStop = False
        '
        'LoadsContainerPanel
        '
        resources.ApplyResources(LoadsContainerPanel, "LoadsContainerPanel")
        LoadsContainerPanel.Name = "LoadsContainerPanel"
        '
        'TabPanel
        '
        resources.ApplyResources(TabPanel, "TabPanel")
        TabPanel.Controls.Add(TabControl1)
        TabPanel.Name = "TabPanel"
        '
        'ConcreteSlabContainerPanel
        '
        ConcreteSlabContainerPanel.Controls.Add(ConcreteSlabLabel)
        ConcreteSlabContainerPanel.Controls.Add(ConcreteSlabComboBox)
        resources.ApplyResources(ConcreteSlabContainerPanel, "ConcreteSlabContainerPanel")
        ConcreteSlabContainerPanel.Name = "ConcreteSlabContainerPanel"
        '
        'ConcreteContainerPanel
        '
        ConcreteContainerPanel.Controls.Add(ConcreteLabel)
        ConcreteContainerPanel.Controls.Add(ConcreteComboBox)
        resources.ApplyResources(ConcreteContainerPanel, "ConcreteContainerPanel")
        ConcreteContainerPanel.Name = "ConcreteContainerPanel"
        '
        'FireProtectionContainerPanel
        '
        FireProtectionContainerPanel.Controls.Add(FireProtectionLabel)
        FireProtectionContainerPanel.Controls.Add(FireProtectionComboBox)
        resources.ApplyResources(FireProtectionContainerPanel, "FireProtectionContainerPanel")
        FireProtectionContainerPanel.Name = "FireProtectionContainerPanel"
        '
        'TypeOfSlabContainerPanel
        '
        TypeOfSlabContainerPanel.Controls.Add(TypeOfSlabLabel)
        TypeOfSlabContainerPanel.Controls.Add(TypeOfSlabComboBox)
        resources.ApplyResources(TypeOfSlabContainerPanel, "TypeOfSlabContainerPanel")
        TypeOfSlabContainerPanel.Name = "TypeOfSlabContainerPanel"
        '
        'CutOptimizingContainerPanel
        '
        CutOptimizingContainerPanel.Controls.Add(CutOptimizingLabel)
        CutOptimizingContainerPanel.Controls.Add(CutOptimizingComboBox)
        resources.ApplyResources(CutOptimizingContainerPanel, "CutOptimizingContainerPanel")
        CutOptimizingContainerPanel.Name = "CutOptimizingContainerPanel"
        '
        'Case3PreselectionContainerPanel
        '
        Case3PreselectionContainerPanel.Controls.Add(Case3PreselectionLabel)
        Case3PreselectionContainerPanel.Controls.Add(Case3PreselectionComboBox)
        resources.ApplyResources(Case3PreselectionContainerPanel, "Case3PreselectionContainerPanel")
        Case3PreselectionContainerPanel.Name = "Case3PreselectionContainerPanel"
        '
        'Statisfy1_3VrdContainerPanel
        '
        Statisfy1_3VrdContainerPanel.Controls.Add(cbx_statisfy1_3Vrd)
        resources.ApplyResources(Statisfy1_3VrdContainerPanel, "Statisfy1_3VrdContainerPanel")
        Statisfy1_3VrdContainerPanel.Name = "Statisfy1_3VrdContainerPanel"
        '
        'MaxUtilizationContainerPanel
        '
        MaxUtilizationContainerPanel.Controls.Add(MaxUtilizationIndexLabelNumEditNL)
        MaxUtilizationContainerPanel.Controls.Add(MaxUtilizationIndexLabel)
        resources.ApplyResources(MaxUtilizationContainerPanel, "MaxUtilizationContainerPanel")
        MaxUtilizationContainerPanel.Name = "MaxUtilizationContainerPanel"
        '
        'Panel2BottomLineContainerPanel
        '
        Panel2BottomLineContainerPanel.Controls.Add(Line3D3)
        resources.ApplyResources(Panel2BottomLineContainerPanel, "Panel2BottomLineContainerPanel")
        Panel2BottomLineContainerPanel.Name = "Panel2BottomLineContainerPanel"
        '
        'cbx_statisfy1_3Vrd
        '
        resources.ApplyResources(cbx_statisfy1_3Vrd, "cbx_statisfy1_3Vrd")
        cbx_statisfy1_3Vrd.Name = "cbx_statisfy1_3Vrd"
        '
        'frmInput
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(TabPanel)
        Me.Controls.Add(ButtonPanel)
        Me.KeyPreview = True
        Me.Name = "frmInput"
        ButtonPanel.ResumeLayout(False)
        TabControl1.ResumeLayout(False)
        CommonTabPage.ResumeLayout(False)
        Tab1BackgroundPanel.ResumeLayout(False)
        GeneralGroupBox.ResumeLayout(False)
        ElementsPanel.ResumeLayout(False)
        ElementsSubPanel.ResumeLayout(False)
        ElementsSubPanel.PerformLayout()
        Panel4.ResumeLayout(False)
        Panel4.PerformLayout()
        CType(pbCornerElements, System.ComponentModel.ISupportInitialize).EndInit()
        CustomFitAtLoggiaSidesPanel.ResumeLayout(False)
        CustomFitAtLoggiaSidesPanel.PerformLayout()
        Panel3.ResumeLayout(False)
        Panel3.PerformLayout()
        SortingPanel.ResumeLayout(False)
        SortingPanel.PerformLayout()
        SpringConstantPanel.ResumeLayout(False)
        SpringConstantPanel.PerformLayout()
        Panel2.ResumeLayout(False)
        Panel1.ResumeLayout(False)
        Panel1.PerformLayout()
        GeometryTabPage.ResumeLayout(False)
        Tab2BackgroundPanel.ResumeLayout(False)
        GeometryGroupBox.ResumeLayout(False)
        LoadsTabPage.ResumeLayout(False)
        Tab3BackgroundPanel.ResumeLayout(False)
        LoadsGroupBox.ResumeLayout(False)
        TabPanel.ResumeLayout(False)
        ConcreteSlabContainerPanel.ResumeLayout(False)
        ConcreteSlabContainerPanel.PerformLayout()
        ConcreteContainerPanel.ResumeLayout(False)
        ConcreteContainerPanel.PerformLayout()
        FireProtectionContainerPanel.ResumeLayout(False)
        FireProtectionContainerPanel.PerformLayout()
        TypeOfSlabContainerPanel.ResumeLayout(False)
        TypeOfSlabContainerPanel.PerformLayout()
        CutOptimizingContainerPanel.ResumeLayout(False)
        CutOptimizingContainerPanel.PerformLayout()
        Case3PreselectionContainerPanel.ResumeLayout(False)
        Case3PreselectionContainerPanel.PerformLayout()
        Statisfy1_3VrdContainerPanel.ResumeLayout(False)
        Statisfy1_3VrdContainerPanel.PerformLayout()
        MaxUtilizationContainerPanel.ResumeLayout(False)
        MaxUtilizationContainerPanel.PerformLayout()
        Panel2BottomLineContainerPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
