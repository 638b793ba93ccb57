<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBearingWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBearingWizard))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.mea5Label = New System.Windows.Forms.Label()
        Me.cbxHeightOffsetType = New System.Windows.Forms.ImageCombo()
        Me.HeightOffsetTypeImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.SupportTypeImageCombo = New System.Windows.Forms.ImageCombo()
        Me.SupportTypeImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.Label6 = New System.Windows.Forms.Label()
        Me.mea4Label = New System.Windows.Forms.Label()
        Me.mea3Label = New System.Windows.Forms.Label()
        Me.mea2Label = New System.Windows.Forms.Label()
        Me.nNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.LbNumEdit = New SellaVia.Windows.NumEdit()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.LeNumEdit = New SellaVia.Windows.NumEdit()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.LaNumEdit = New SellaVia.Windows.NumEdit()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LNumEdit = New SellaVia.Windows.NumEdit()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.mea1Label = New System.Windows.Forms.Label()
        Me.cbxConcreteCover = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.owNumEdit = New SellaVia.Windows.NumEdit()
        Me.mea6Label = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        CType(Me.nNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.mea6Label)
        Me.GroupBox1.Controls.Add(Me.owNumEdit)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.cbxConcreteCover)
        Me.GroupBox1.Controls.Add(Me.mea5Label)
        Me.GroupBox1.Controls.Add(Me.cbxHeightOffsetType)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.SupportTypeImageCombo)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.mea4Label)
        Me.GroupBox1.Controls.Add(Me.mea3Label)
        Me.GroupBox1.Controls.Add(Me.mea2Label)
        Me.GroupBox1.Controls.Add(Me.nNumericUpDown)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.LbNumEdit)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.LeNumEdit)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.LaNumEdit)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.LNumEdit)
        Me.GroupBox1.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'mea5Label
        '
        resources.ApplyResources(Me.mea5Label, "mea5Label")
        Me.mea5Label.Name = "mea5Label"
        '
        'cbxHeightOffsetType
        '
        resources.ApplyResources(Me.cbxHeightOffsetType, "cbxHeightOffsetType")
        Me.cbxHeightOffsetType.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cbxHeightOffsetType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxHeightOffsetType.DropDownWidth = 200
        Me.cbxHeightOffsetType.FormattingEnabled = True
        Me.cbxHeightOffsetType.ImageList = Me.HeightOffsetTypeImageList
        Me.cbxHeightOffsetType.Name = "cbxHeightOffsetType"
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
        'SupportTypeImageCombo
        '
        Me.SupportTypeImageCombo.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SupportTypeImageCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SupportTypeImageCombo.FormattingEnabled = True
        Me.SupportTypeImageCombo.ImageList = Me.SupportTypeImageList
        resources.ApplyResources(Me.SupportTypeImageCombo, "SupportTypeImageCombo")
        Me.SupportTypeImageCombo.Name = "SupportTypeImageCombo"
        '
        'SupportTypeImageList
        '
        Me.SupportTypeImageList.ImageStream = CType(resources.GetObject("SupportTypeImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.SupportTypeImageList.TransparentColor = System.Drawing.Color.Magenta
        Me.SupportTypeImageList.Images.SetKeyName(0, "Einspannung.bmp")
        Me.SupportTypeImageList.Images.SetKeyName(1, "Auflagersymbol-grün.bmp")
        Me.SupportTypeImageList.Images.SetKeyName(2, "Keine Auflager.bmp")
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'mea4Label
        '
        resources.ApplyResources(Me.mea4Label, "mea4Label")
        Me.mea4Label.Name = "mea4Label"
        '
        'mea3Label
        '
        resources.ApplyResources(Me.mea3Label, "mea3Label")
        Me.mea3Label.Name = "mea3Label"
        '
        'mea2Label
        '
        resources.ApplyResources(Me.mea2Label, "mea2Label")
        Me.mea2Label.Name = "mea2Label"
        '
        'nNumericUpDown
        '
        resources.ApplyResources(Me.nNumericUpDown, "nNumericUpDown")
        Me.nNumericUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nNumericUpDown.Name = "nNumericUpDown"
        Me.nNumericUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'LbNumEdit
        '
        resources.ApplyResources(Me.LbNumEdit, "LbNumEdit")
        Me.LbNumEdit.Max = 100000.0R
        Me.LbNumEdit.Min = 0R
        Me.LbNumEdit.Name = "LbNumEdit"
        Me.LbNumEdit.RangeOfValue = SellaVia.Windows.NumEdit.RangeValue.MinToMax
        Me.LbNumEdit.Unit = Nothing
        Me.LbNumEdit.Value = "0"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'LeNumEdit
        '
        resources.ApplyResources(Me.LeNumEdit, "LeNumEdit")
        Me.LeNumEdit.Max = 100000.0R
        Me.LeNumEdit.Min = 0R
        Me.LeNumEdit.Name = "LeNumEdit"
        Me.LeNumEdit.RangeOfValue = SellaVia.Windows.NumEdit.RangeValue.MinToMax
        Me.LeNumEdit.Unit = Nothing
        Me.LeNumEdit.Value = "0"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'LaNumEdit
        '
        resources.ApplyResources(Me.LaNumEdit, "LaNumEdit")
        Me.LaNumEdit.Max = 100000.0R
        Me.LaNumEdit.Min = 0R
        Me.LaNumEdit.Name = "LaNumEdit"
        Me.LaNumEdit.RangeOfValue = SellaVia.Windows.NumEdit.RangeValue.MinToMax
        Me.LaNumEdit.Unit = Nothing
        Me.LaNumEdit.Value = "0"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'LNumEdit
        '
        resources.ApplyResources(Me.LNumEdit, "LNumEdit")
        Me.LNumEdit.Max = 100000.0R
        Me.LNumEdit.Min = 0R
        Me.LNumEdit.Name = "LNumEdit"
        Me.LNumEdit.RangeOfValue = SellaVia.Windows.NumEdit.RangeValue.MinToMax
        Me.LNumEdit.Unit = Nothing
        Me.LNumEdit.Value = "1"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'OKButton
        '
        resources.ApplyResources(Me.OKButton, "OKButton")
        Me.OKButton.Name = "OKButton"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'CancelBtn
        '
        resources.ApplyResources(Me.CancelBtn, "CancelBtn")
        Me.CancelBtn.CausesValidation = False
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'mea1Label
        '
        resources.ApplyResources(Me.mea1Label, "mea1Label")
        Me.mea1Label.Name = "mea1Label"
        '
        'cbxConcreteCover
        '
        Me.cbxConcreteCover.FormattingEnabled = True
        resources.ApplyResources(Me.cbxConcreteCover, "cbxConcreteCover")
        Me.cbxConcreteCover.Name = "cbxConcreteCover"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'owNumEdit
        '
        resources.ApplyResources(Me.owNumEdit, "owNumEdit")
        Me.owNumEdit.Max = 100000.0R
        Me.owNumEdit.Min = 0R
        Me.owNumEdit.Name = "owNumEdit"
        Me.owNumEdit.RangeOfValue = SellaVia.Windows.NumEdit.RangeValue.MinToMax
        Me.owNumEdit.Unit = Nothing
        Me.owNumEdit.Value = "0"
        '
        'mea6Label
        '
        resources.ApplyResources(Me.mea6Label, "mea6Label")
        Me.mea6Label.Name = "mea6Label"
        '
        'frmBearingWizard
        '
        Me.AcceptButton = Me.OKButton
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBtn
        Me.Controls.Add(Me.mea1Label)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBearingWizard"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.nNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents LbNumEdit As SellaVia.Windows.NumEdit
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LeNumEdit As SellaVia.Windows.NumEdit
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LaNumEdit As SellaVia.Windows.NumEdit
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LNumEdit As SellaVia.Windows.NumEdit
    Friend WithEvents nNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents mea4Label As System.Windows.Forms.Label
    Friend WithEvents mea3Label As System.Windows.Forms.Label
    Friend WithEvents mea2Label As System.Windows.Forms.Label
    Friend WithEvents mea1Label As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents SupportTypeImageCombo As System.Windows.Forms.ImageCombo
    Private WithEvents SupportTypeImageList As System.Windows.Forms.ImageList
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cbxHeightOffsetType As System.Windows.Forms.ImageCombo
    Friend WithEvents mea5Label As System.Windows.Forms.Label
    Friend WithEvents HeightOffsetTypeImageList As System.Windows.Forms.ImageList
    Friend WithEvents cbxConcreteCover As ComboBox
    Friend WithEvents mea6Label As Label
    Friend WithEvents owNumEdit As SellaVia.Windows.NumEdit
    Friend WithEvents Label9 As Label
End Class
