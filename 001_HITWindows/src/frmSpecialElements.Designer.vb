<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSpecialElements
    Inherits HIT.Windows.frmViewBase

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSpecialElements))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.SpecialElementsTabPage = New System.Windows.Forms.TabPage()
        Me.SpecialElementsTabBackgroundPanel = New System.Windows.Forms.Panel()
        Me.SpecialElementsGroupBox = New System.Windows.Forms.GroupBox()
        Me.SpecialElementsPanel = New System.Windows.Forms.Panel()
        Me.TransportAnchorPanel = New System.Windows.Forms.Panel()
        Me.YTransportAnchorPanel = New System.Windows.Forms.Panel()
        Me.Line3D4 = New SellaVia.Windows.Line3D()
        Me.YTransportAnchorAddButton = New System.Windows.Forms.Button()
        Me.ButtonImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.YTransportAnchorDeleteButton = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.YTransportAnchorDataGridView = New System.Windows.Forms.DataGridView()
        Me.YTransportAnchorNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.YTransportAnchorSpace = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.YTransportAnchorWidth = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.YTransportAnchorName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.XTransportAnchorPanel = New System.Windows.Forms.Panel()
        Me.Line3D3 = New SellaVia.Windows.Line3D()
        Me.XTransportAnchorAddButton = New System.Windows.Forms.Button()
        Me.XTransportAnchorDelButton = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.XTransportAnchorDataGridView = New System.Windows.Forms.DataGridView()
        Me.XTransportAnchorNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.XTransportAnchorSpace = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.XTransportAnchorWidth = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.XTransportAnchorName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.chkTransportAnchor = New System.Windows.Forms.CheckBox()
        Me.HTElementsPanel = New System.Windows.Forms.Panel()
        Me.LoadsPanel = New System.Windows.Forms.Panel()
        Me.PictureBoxMy = New System.Windows.Forms.PictureBox()
        Me.txtLiftingMomentsY = New SellaVia.Windows.NumEditNL()
        Me.lblLiftingMomentsY = New SellaVia.Windows.IndexLabel()
        Me.PictureBoxMx = New System.Windows.Forms.PictureBox()
        Me.PictureBoxHperp = New System.Windows.Forms.PictureBox()
        Me.PictureBoxHparallel = New System.Windows.Forms.PictureBox()
        Me.txtLiftingMomentsX = New SellaVia.Windows.NumEditNL()
        Me.lblLiftingMomentsX = New SellaVia.Windows.IndexLabel()
        Me.txtVerticalToJoints = New SellaVia.Windows.NumEditNL()
        Me.lblVerticalToJoints = New SellaVia.Windows.IndexLabel()
        Me.txtParallelToJoints = New SellaVia.Windows.NumEditNL()
        Me.lblParallelToJoints = New SellaVia.Windows.IndexLabel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.YSpecialElementsPanel = New System.Windows.Forms.Panel()
        Me.Line3D1 = New SellaVia.Windows.Line3D()
        Me.YAddButton = New System.Windows.Forms.Button()
        Me.YDelButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.YSpecialElementsDataGridView = New System.Windows.Forms.DataGridView()
        Me.YNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.YSpace = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.XSpecialElementsPanel = New System.Windows.Forms.Panel()
        Me.Line3D2 = New SellaVia.Windows.Line3D()
        Me.XAddButton = New System.Windows.Forms.Button()
        Me.XDelButton = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.XSpecialElementsDataGridView = New System.Windows.Forms.DataGridView()
        Me.No = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Space = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.chkHTElements = New System.Windows.Forms.CheckBox()
        Me.SpecialElementsBackButton = New System.Windows.Forms.Button()
        Me.SpecialElementsContinueButton = New System.Windows.Forms.Button()
        Me.LoadsImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.IdTextRenderer1 = New HIT.Views.IdTextRenderer()
        Me.TabControl1.SuspendLayout()
        Me.SpecialElementsTabPage.SuspendLayout()
        Me.SpecialElementsTabBackgroundPanel.SuspendLayout()
        Me.SpecialElementsGroupBox.SuspendLayout()
        Me.SpecialElementsPanel.SuspendLayout()
        Me.TransportAnchorPanel.SuspendLayout()
        Me.YTransportAnchorPanel.SuspendLayout()
        CType(Me.YTransportAnchorDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XTransportAnchorPanel.SuspendLayout()
        CType(Me.XTransportAnchorDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.HTElementsPanel.SuspendLayout()
        Me.LoadsPanel.SuspendLayout()
        CType(Me.PictureBoxMy, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxMx, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxHperp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxHparallel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.YSpecialElementsPanel.SuspendLayout()
        CType(Me.YSpecialElementsDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XSpecialElementsPanel.SuspendLayout()
        CType(Me.XSpecialElementsDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Controls.Add(Me.SpecialElementsTabPage)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'SpecialElementsTabPage
        '
        Me.SpecialElementsTabPage.Controls.Add(Me.SpecialElementsTabBackgroundPanel)
        resources.ApplyResources(Me.SpecialElementsTabPage, "SpecialElementsTabPage")
        Me.SpecialElementsTabPage.Name = "SpecialElementsTabPage"
        Me.SpecialElementsTabPage.UseVisualStyleBackColor = True
        '
        'SpecialElementsTabBackgroundPanel
        '
        resources.ApplyResources(Me.SpecialElementsTabBackgroundPanel, "SpecialElementsTabBackgroundPanel")
        Me.SpecialElementsTabBackgroundPanel.Controls.Add(Me.SpecialElementsGroupBox)
        Me.SpecialElementsTabBackgroundPanel.Controls.Add(Me.SpecialElementsBackButton)
        Me.SpecialElementsTabBackgroundPanel.Controls.Add(Me.SpecialElementsContinueButton)
        Me.SpecialElementsTabBackgroundPanel.Name = "SpecialElementsTabBackgroundPanel"
        '
        'SpecialElementsGroupBox
        '
        resources.ApplyResources(Me.SpecialElementsGroupBox, "SpecialElementsGroupBox")
        Me.SpecialElementsGroupBox.Controls.Add(Me.SpecialElementsPanel)
        Me.SpecialElementsGroupBox.Name = "SpecialElementsGroupBox"
        Me.SpecialElementsGroupBox.TabStop = False
        '
        'SpecialElementsPanel
        '
        resources.ApplyResources(Me.SpecialElementsPanel, "SpecialElementsPanel")
        Me.SpecialElementsPanel.Controls.Add(Me.TransportAnchorPanel)
        Me.SpecialElementsPanel.Controls.Add(Me.chkTransportAnchor)
        Me.SpecialElementsPanel.Controls.Add(Me.HTElementsPanel)
        Me.SpecialElementsPanel.Controls.Add(Me.chkHTElements)
        Me.SpecialElementsPanel.Name = "SpecialElementsPanel"
        '
        'TransportAnchorPanel
        '
        resources.ApplyResources(Me.TransportAnchorPanel, "TransportAnchorPanel")
        Me.TransportAnchorPanel.Controls.Add(Me.YTransportAnchorPanel)
        Me.TransportAnchorPanel.Controls.Add(Me.XTransportAnchorPanel)
        Me.TransportAnchorPanel.Name = "TransportAnchorPanel"
        '
        'YTransportAnchorPanel
        '
        Me.YTransportAnchorPanel.Controls.Add(Me.Line3D4)
        Me.YTransportAnchorPanel.Controls.Add(Me.YTransportAnchorAddButton)
        Me.YTransportAnchorPanel.Controls.Add(Me.YTransportAnchorDeleteButton)
        Me.YTransportAnchorPanel.Controls.Add(Me.Label5)
        Me.YTransportAnchorPanel.Controls.Add(Me.YTransportAnchorDataGridView)
        resources.ApplyResources(Me.YTransportAnchorPanel, "YTransportAnchorPanel")
        Me.YTransportAnchorPanel.Name = "YTransportAnchorPanel"
        '
        'Line3D4
        '
        resources.ApplyResources(Me.Line3D4, "Line3D4")
        Me.Line3D4.Color1 = System.Drawing.Color.Gray
        Me.Line3D4.Color2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Line3D4.Name = "Line3D4"
        Me.Line3D4.TabStop = False
        '
        'YTransportAnchorAddButton
        '
        resources.ApplyResources(Me.YTransportAnchorAddButton, "YTransportAnchorAddButton")
        Me.YTransportAnchorAddButton.ImageList = Me.ButtonImageList
        Me.YTransportAnchorAddButton.Name = "YTransportAnchorAddButton"
        Me.YTransportAnchorAddButton.UseVisualStyleBackColor = True
        '
        'ButtonImageList
        '
        Me.ButtonImageList.ImageStream = CType(resources.GetObject("ButtonImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ButtonImageList.TransparentColor = System.Drawing.Color.White
        Me.ButtonImageList.Images.SetKeyName(0, "wizard.png")
        Me.ButtonImageList.Images.SetKeyName(1, "Delete.bmp")
        Me.ButtonImageList.Images.SetKeyName(2, "InsertRow.ico")
        '
        'YTransportAnchorDeleteButton
        '
        resources.ApplyResources(Me.YTransportAnchorDeleteButton, "YTransportAnchorDeleteButton")
        Me.YTransportAnchorDeleteButton.ImageList = Me.ButtonImageList
        Me.YTransportAnchorDeleteButton.Name = "YTransportAnchorDeleteButton"
        Me.YTransportAnchorDeleteButton.UseVisualStyleBackColor = True
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'YTransportAnchorDataGridView
        '
        Me.YTransportAnchorDataGridView.AllowUserToAddRows = False
        Me.YTransportAnchorDataGridView.AllowUserToDeleteRows = False
        resources.ApplyResources(Me.YTransportAnchorDataGridView, "YTransportAnchorDataGridView")
        Me.YTransportAnchorDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.YTransportAnchorDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.YTransportAnchorNo, Me.YTransportAnchorSpace, Me.YTransportAnchorWidth, Me.YTransportAnchorName})
        Me.YTransportAnchorDataGridView.Name = "YTransportAnchorDataGridView"
        Me.YTransportAnchorDataGridView.RowHeadersVisible = False
        '
        'YTransportAnchorNo
        '
        resources.ApplyResources(Me.YTransportAnchorNo, "YTransportAnchorNo")
        Me.YTransportAnchorNo.Name = "YTransportAnchorNo"
        Me.YTransportAnchorNo.ReadOnly = True
        '
        'YTransportAnchorSpace
        '
        resources.ApplyResources(Me.YTransportAnchorSpace, "YTransportAnchorSpace")
        Me.YTransportAnchorSpace.Name = "YTransportAnchorSpace"
        '
        'YTransportAnchorWidth
        '
        resources.ApplyResources(Me.YTransportAnchorWidth, "YTransportAnchorWidth")
        Me.YTransportAnchorWidth.Name = "YTransportAnchorWidth"
        '
        'YTransportAnchorName
        '
        resources.ApplyResources(Me.YTransportAnchorName, "YTransportAnchorName")
        Me.YTransportAnchorName.Name = "YTransportAnchorName"
        '
        'XTransportAnchorPanel
        '
        Me.XTransportAnchorPanel.Controls.Add(Me.Line3D3)
        Me.XTransportAnchorPanel.Controls.Add(Me.XTransportAnchorAddButton)
        Me.XTransportAnchorPanel.Controls.Add(Me.XTransportAnchorDelButton)
        Me.XTransportAnchorPanel.Controls.Add(Me.Label4)
        Me.XTransportAnchorPanel.Controls.Add(Me.XTransportAnchorDataGridView)
        resources.ApplyResources(Me.XTransportAnchorPanel, "XTransportAnchorPanel")
        Me.XTransportAnchorPanel.Name = "XTransportAnchorPanel"
        '
        'Line3D3
        '
        resources.ApplyResources(Me.Line3D3, "Line3D3")
        Me.Line3D3.Color1 = System.Drawing.Color.Gray
        Me.Line3D3.Color2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Line3D3.Name = "Line3D3"
        Me.Line3D3.TabStop = False
        '
        'XTransportAnchorAddButton
        '
        resources.ApplyResources(Me.XTransportAnchorAddButton, "XTransportAnchorAddButton")
        Me.XTransportAnchorAddButton.ImageList = Me.ButtonImageList
        Me.XTransportAnchorAddButton.Name = "XTransportAnchorAddButton"
        Me.XTransportAnchorAddButton.UseVisualStyleBackColor = True
        '
        'XTransportAnchorDelButton
        '
        resources.ApplyResources(Me.XTransportAnchorDelButton, "XTransportAnchorDelButton")
        Me.XTransportAnchorDelButton.ImageList = Me.ButtonImageList
        Me.XTransportAnchorDelButton.Name = "XTransportAnchorDelButton"
        Me.XTransportAnchorDelButton.UseVisualStyleBackColor = True
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'XTransportAnchorDataGridView
        '
        Me.XTransportAnchorDataGridView.AllowUserToAddRows = False
        Me.XTransportAnchorDataGridView.AllowUserToDeleteRows = False
        resources.ApplyResources(Me.XTransportAnchorDataGridView, "XTransportAnchorDataGridView")
        Me.XTransportAnchorDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.XTransportAnchorDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.XTransportAnchorNo, Me.XTransportAnchorSpace, Me.XTransportAnchorWidth, Me.XTransportAnchorName})
        Me.XTransportAnchorDataGridView.Name = "XTransportAnchorDataGridView"
        Me.XTransportAnchorDataGridView.RowHeadersVisible = False
        '
        'XTransportAnchorNo
        '
        resources.ApplyResources(Me.XTransportAnchorNo, "XTransportAnchorNo")
        Me.XTransportAnchorNo.Name = "XTransportAnchorNo"
        Me.XTransportAnchorNo.ReadOnly = True
        '
        'XTransportAnchorSpace
        '
        resources.ApplyResources(Me.XTransportAnchorSpace, "XTransportAnchorSpace")
        Me.XTransportAnchorSpace.Name = "XTransportAnchorSpace"
        '
        'XTransportAnchorWidth
        '
        resources.ApplyResources(Me.XTransportAnchorWidth, "XTransportAnchorWidth")
        Me.XTransportAnchorWidth.Name = "XTransportAnchorWidth"
        '
        'XTransportAnchorName
        '
        resources.ApplyResources(Me.XTransportAnchorName, "XTransportAnchorName")
        Me.XTransportAnchorName.Name = "XTransportAnchorName"
        '
        'chkTransportAnchor
        '
        resources.ApplyResources(Me.chkTransportAnchor, "chkTransportAnchor")
        Me.chkTransportAnchor.Name = "chkTransportAnchor"
        Me.chkTransportAnchor.UseVisualStyleBackColor = True
        '
        'HTElementsPanel
        '
        resources.ApplyResources(Me.HTElementsPanel, "HTElementsPanel")
        Me.HTElementsPanel.Controls.Add(Me.LoadsPanel)
        Me.HTElementsPanel.Controls.Add(Me.YSpecialElementsPanel)
        Me.HTElementsPanel.Controls.Add(Me.XSpecialElementsPanel)
        Me.HTElementsPanel.Name = "HTElementsPanel"
        '
        'LoadsPanel
        '
        Me.LoadsPanel.Controls.Add(Me.PictureBoxMy)
        Me.LoadsPanel.Controls.Add(Me.txtLiftingMomentsY)
        Me.LoadsPanel.Controls.Add(Me.lblLiftingMomentsY)
        Me.LoadsPanel.Controls.Add(Me.PictureBoxMx)
        Me.LoadsPanel.Controls.Add(Me.PictureBoxHperp)
        Me.LoadsPanel.Controls.Add(Me.PictureBoxHparallel)
        Me.LoadsPanel.Controls.Add(Me.txtLiftingMomentsX)
        Me.LoadsPanel.Controls.Add(Me.lblLiftingMomentsX)
        Me.LoadsPanel.Controls.Add(Me.txtVerticalToJoints)
        Me.LoadsPanel.Controls.Add(Me.lblVerticalToJoints)
        Me.LoadsPanel.Controls.Add(Me.txtParallelToJoints)
        Me.LoadsPanel.Controls.Add(Me.lblParallelToJoints)
        Me.LoadsPanel.Controls.Add(Me.Label3)
        resources.ApplyResources(Me.LoadsPanel, "LoadsPanel")
        Me.LoadsPanel.Name = "LoadsPanel"
        '
        'PictureBoxMy
        '
        resources.ApplyResources(Me.PictureBoxMy, "PictureBoxMy")
        Me.PictureBoxMy.Image = My.Resources.Resources.Lifting_Moments
        Me.PictureBoxMy.Name = "PictureBoxMy"
        Me.PictureBoxMy.TabStop = False
        '
        'txtLiftingMomentsY
        '
        resources.ApplyResources(Me.txtLiftingMomentsY, "txtLiftingMomentsY")
        Me.txtLiftingMomentsY.Name = "txtLiftingMomentsY"
        Me.txtLiftingMomentsY.Value = 0.0R
        Me.txtLiftingMomentsY.ValueType = SellaVia.Windows.NumEditNL.EditType.Simple
        '
        'lblLiftingMomentsY
        '
        resources.ApplyResources(Me.lblLiftingMomentsY, "lblLiftingMomentsY")
        Me.lblLiftingMomentsY.BackColor = System.Drawing.Color.Transparent
        Me.lblLiftingMomentsY.Name = "lblLiftingMomentsY"
        Me.lblLiftingMomentsY.TabStop = False
        '
        'PictureBoxMx
        '
        resources.ApplyResources(Me.PictureBoxMx, "PictureBoxMx")
        Me.PictureBoxMx.Image = My.Resources.Resources.Lifting_Moments
        Me.PictureBoxMx.Name = "PictureBoxMx"
        Me.PictureBoxMx.TabStop = False
        '
        'PictureBoxHperp
        '
        resources.ApplyResources(Me.PictureBoxHperp, "PictureBoxHperp")
        Me.PictureBoxHperp.Image = My.Resources.Resources.Perpendicular_to_joints
        Me.PictureBoxHperp.Name = "PictureBoxHperp"
        Me.PictureBoxHperp.TabStop = False
        '
        'PictureBoxHparallel
        '
        resources.ApplyResources(Me.PictureBoxHparallel, "PictureBoxHparallel")
        Me.PictureBoxHparallel.Image = My.Resources.Resources.Parallel_to_joints
        Me.PictureBoxHparallel.InitialImage = My.Resources.Resources.Parallel_to_joints
        Me.PictureBoxHparallel.Name = "PictureBoxHparallel"
        Me.PictureBoxHparallel.TabStop = False
        '
        'txtLiftingMomentsX
        '
        resources.ApplyResources(Me.txtLiftingMomentsX, "txtLiftingMomentsX")
        Me.txtLiftingMomentsX.Name = "txtLiftingMomentsX"
        Me.txtLiftingMomentsX.Value = 0.0R
        Me.txtLiftingMomentsX.ValueType = SellaVia.Windows.NumEditNL.EditType.Simple
        '
        'lblLiftingMomentsX
        '
        resources.ApplyResources(Me.lblLiftingMomentsX, "lblLiftingMomentsX")
        Me.lblLiftingMomentsX.BackColor = System.Drawing.Color.Transparent
        Me.lblLiftingMomentsX.Name = "lblLiftingMomentsX"
        Me.lblLiftingMomentsX.TabStop = False
        '
        'txtVerticalToJoints
        '
        resources.ApplyResources(Me.txtVerticalToJoints, "txtVerticalToJoints")
        Me.txtVerticalToJoints.Name = "txtVerticalToJoints"
        Me.txtVerticalToJoints.Value = 0.0R
        Me.txtVerticalToJoints.ValueType = SellaVia.Windows.NumEditNL.EditType.Simple
        '
        'lblVerticalToJoints
        '
        resources.ApplyResources(Me.lblVerticalToJoints, "lblVerticalToJoints")
        Me.lblVerticalToJoints.BackColor = System.Drawing.Color.Transparent
        Me.lblVerticalToJoints.Name = "lblVerticalToJoints"
        Me.lblVerticalToJoints.TabStop = False
        '
        'txtParallelToJoints
        '
        resources.ApplyResources(Me.txtParallelToJoints, "txtParallelToJoints")
        Me.txtParallelToJoints.Name = "txtParallelToJoints"
        Me.txtParallelToJoints.Value = 0.0R
        Me.txtParallelToJoints.ValueType = SellaVia.Windows.NumEditNL.EditType.Simple
        '
        'lblParallelToJoints
        '
        resources.ApplyResources(Me.lblParallelToJoints, "lblParallelToJoints")
        Me.lblParallelToJoints.BackColor = System.Drawing.Color.Transparent
        Me.lblParallelToJoints.Name = "lblParallelToJoints"
        Me.lblParallelToJoints.TabStop = False
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'YSpecialElementsPanel
        '
        Me.YSpecialElementsPanel.Controls.Add(Me.Line3D1)
        Me.YSpecialElementsPanel.Controls.Add(Me.YAddButton)
        Me.YSpecialElementsPanel.Controls.Add(Me.YDelButton)
        Me.YSpecialElementsPanel.Controls.Add(Me.Label1)
        Me.YSpecialElementsPanel.Controls.Add(Me.YSpecialElementsDataGridView)
        resources.ApplyResources(Me.YSpecialElementsPanel, "YSpecialElementsPanel")
        Me.YSpecialElementsPanel.Name = "YSpecialElementsPanel"
        '
        'Line3D1
        '
        resources.ApplyResources(Me.Line3D1, "Line3D1")
        Me.Line3D1.Color1 = System.Drawing.Color.Gray
        Me.Line3D1.Color2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Line3D1.Name = "Line3D1"
        Me.Line3D1.TabStop = False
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
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'YSpecialElementsDataGridView
        '
        Me.YSpecialElementsDataGridView.AllowUserToAddRows = False
        Me.YSpecialElementsDataGridView.AllowUserToDeleteRows = False
        resources.ApplyResources(Me.YSpecialElementsDataGridView, "YSpecialElementsDataGridView")
        Me.YSpecialElementsDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.YSpecialElementsDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.YNo, Me.YSpace})
        Me.YSpecialElementsDataGridView.Name = "YSpecialElementsDataGridView"
        Me.YSpecialElementsDataGridView.RowHeadersVisible = False
        '
        'YNo
        '
        resources.ApplyResources(Me.YNo, "YNo")
        Me.YNo.Name = "YNo"
        Me.YNo.ReadOnly = True
        '
        'YSpace
        '
        resources.ApplyResources(Me.YSpace, "YSpace")
        Me.YSpace.Name = "YSpace"
        '
        'XSpecialElementsPanel
        '
        Me.XSpecialElementsPanel.Controls.Add(Me.Line3D2)
        Me.XSpecialElementsPanel.Controls.Add(Me.XAddButton)
        Me.XSpecialElementsPanel.Controls.Add(Me.XDelButton)
        Me.XSpecialElementsPanel.Controls.Add(Me.Label2)
        Me.XSpecialElementsPanel.Controls.Add(Me.XSpecialElementsDataGridView)
        resources.ApplyResources(Me.XSpecialElementsPanel, "XSpecialElementsPanel")
        Me.XSpecialElementsPanel.Name = "XSpecialElementsPanel"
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
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'XSpecialElementsDataGridView
        '
        Me.XSpecialElementsDataGridView.AllowUserToAddRows = False
        Me.XSpecialElementsDataGridView.AllowUserToDeleteRows = False
        resources.ApplyResources(Me.XSpecialElementsDataGridView, "XSpecialElementsDataGridView")
        Me.XSpecialElementsDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.XSpecialElementsDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.No, Me.Space})
        Me.XSpecialElementsDataGridView.Name = "XSpecialElementsDataGridView"
        Me.XSpecialElementsDataGridView.RowHeadersVisible = False
        '
        'No
        '
        resources.ApplyResources(Me.No, "No")
        Me.No.Name = "No"
        Me.No.ReadOnly = True
        '
        'Space
        '
        resources.ApplyResources(Me.Space, "Space")
        Me.Space.Name = "Space"
        '
        'chkHTElements
        '
        resources.ApplyResources(Me.chkHTElements, "chkHTElements")
        Me.chkHTElements.Name = "chkHTElements"
        Me.chkHTElements.UseVisualStyleBackColor = True
        '
        'SpecialElementsBackButton
        '
        resources.ApplyResources(Me.SpecialElementsBackButton, "SpecialElementsBackButton")
        Me.SpecialElementsBackButton.Name = "SpecialElementsBackButton"
        Me.SpecialElementsBackButton.Tag = "back"
        '
        'SpecialElementsContinueButton
        '
        resources.ApplyResources(Me.SpecialElementsContinueButton, "SpecialElementsContinueButton")
        Me.SpecialElementsContinueButton.Name = "SpecialElementsContinueButton"
        Me.SpecialElementsContinueButton.Tag = "continue"
        Me.SpecialElementsContinueButton.UseVisualStyleBackColor = False
        '
        'LoadsImageList
        '
        Me.LoadsImageList.ImageStream = CType(resources.GetObject("LoadsImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.LoadsImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.LoadsImageList.Images.SetKeyName(0, "Lifting Moments.png")
        Me.LoadsImageList.Images.SetKeyName(1, "Parallel to joints.png")
        Me.LoadsImageList.Images.SetKeyName(2, "Perpendicular to joints.png")
        '
        'frmSpecialElements
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "frmSpecialElements"
        Me.TabControl1.ResumeLayout(False)
        Me.SpecialElementsTabPage.ResumeLayout(False)
        Me.SpecialElementsTabBackgroundPanel.ResumeLayout(False)
        Me.SpecialElementsGroupBox.ResumeLayout(False)
        Me.SpecialElementsPanel.ResumeLayout(False)
        Me.SpecialElementsPanel.PerformLayout()
        Me.TransportAnchorPanel.ResumeLayout(False)
        Me.YTransportAnchorPanel.ResumeLayout(False)
        Me.YTransportAnchorPanel.PerformLayout()
        CType(Me.YTransportAnchorDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XTransportAnchorPanel.ResumeLayout(False)
        Me.XTransportAnchorPanel.PerformLayout()
        CType(Me.XTransportAnchorDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.HTElementsPanel.ResumeLayout(False)
        Me.LoadsPanel.ResumeLayout(False)
        Me.LoadsPanel.PerformLayout()
        CType(Me.PictureBoxMy, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxMx, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxHperp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxHparallel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.YSpecialElementsPanel.ResumeLayout(False)
        Me.YSpecialElementsPanel.PerformLayout()
        CType(Me.YSpecialElementsDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XSpecialElementsPanel.ResumeLayout(False)
        Me.XSpecialElementsPanel.PerformLayout()
        CType(Me.XSpecialElementsDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents SpecialElementsTabPage As System.Windows.Forms.TabPage
    Friend WithEvents SpecialElementsTabBackgroundPanel As System.Windows.Forms.Panel
    Friend WithEvents SpecialElementsContinueButton As System.Windows.Forms.Button
    Friend WithEvents SpecialElementsBackButton As System.Windows.Forms.Button
    Friend WithEvents SpecialElementsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents chkHTElements As System.Windows.Forms.CheckBox
    Friend WithEvents XSpecialElementsDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents XSpecialElementsPanel As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Line3D2 As SellaVia.Windows.Line3D
    Friend WithEvents XAddButton As System.Windows.Forms.Button
    Friend WithEvents XDelButton As System.Windows.Forms.Button
    Friend WithEvents ButtonImageList As System.Windows.Forms.ImageList
    Friend WithEvents YSpecialElementsPanel As System.Windows.Forms.Panel
    Friend WithEvents Line3D1 As SellaVia.Windows.Line3D
    Friend WithEvents YAddButton As System.Windows.Forms.Button
    Friend WithEvents YDelButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents YSpecialElementsDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents LoadsPanel As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents IdTextRenderer1 As HIT.Views.IdTextRenderer
    Friend WithEvents txtLiftingMomentsX As SellaVia.Windows.NumEditNL
    Friend WithEvents lblLiftingMomentsX As SellaVia.Windows.IndexLabel
    Friend WithEvents txtVerticalToJoints As SellaVia.Windows.NumEditNL
    Friend WithEvents lblVerticalToJoints As SellaVia.Windows.IndexLabel
    Friend WithEvents txtParallelToJoints As SellaVia.Windows.NumEditNL
    Friend WithEvents lblParallelToJoints As SellaVia.Windows.IndexLabel
    Friend WithEvents LoadsImageList As System.Windows.Forms.ImageList
    Friend WithEvents PictureBoxHparallel As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxHperp As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxMx As System.Windows.Forms.PictureBox
    Friend WithEvents SpecialElementsPanel As System.Windows.Forms.Panel
    Friend WithEvents No As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Space As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents YNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents YSpace As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents HTElementsPanel As System.Windows.Forms.Panel
    Friend WithEvents PictureBoxMy As System.Windows.Forms.PictureBox
    Friend WithEvents txtLiftingMomentsY As SellaVia.Windows.NumEditNL
    Friend WithEvents lblLiftingMomentsY As SellaVia.Windows.IndexLabel
    Friend WithEvents XTransportAnchorPanel As System.Windows.Forms.Panel
    Friend WithEvents Line3D3 As SellaVia.Windows.Line3D
    Friend WithEvents XTransportAnchorAddButton As System.Windows.Forms.Button
    Friend WithEvents XTransportAnchorDelButton As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents XTransportAnchorDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents chkTransportAnchor As System.Windows.Forms.CheckBox
    Friend WithEvents TransportAnchorPanel As System.Windows.Forms.Panel
    Friend WithEvents YTransportAnchorPanel As System.Windows.Forms.Panel
    Friend WithEvents Line3D4 As SellaVia.Windows.Line3D
    Friend WithEvents YTransportAnchorAddButton As System.Windows.Forms.Button
    Friend WithEvents YTransportAnchorDeleteButton As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents YTransportAnchorDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents YTransportAnchorNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents YTransportAnchorSpace As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents YTransportAnchorWidth As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents YTransportAnchorName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents XTransportAnchorNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents XTransportAnchorSpace As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents XTransportAnchorWidth As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents XTransportAnchorName As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
