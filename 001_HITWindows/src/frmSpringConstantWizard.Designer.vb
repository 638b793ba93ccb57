<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSpringConstantWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSpringConstantWizard))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.TopGroupBox = New System.Windows.Forms.GroupBox()
        Me.constrainedTopRadioButton = New System.Windows.Forms.RadioButton()
        Me.hingedTopRadioButton = New System.Windows.Forms.RadioButton()
        Me.connectionTopLabel = New System.Windows.Forms.Label()
        Me.ETopNumEditNL = New SellaVia.Windows.NumEditNL()
        Me.ETopIndexLabel = New SellaVia.Windows.IndexLabel()
        Me.dTopNumEditNL = New SellaVia.Windows.NumEditNL()
        Me.dTopIndexLabel = New SellaVia.Windows.IndexLabel()
        Me.bTopNumEditNL = New SellaVia.Windows.NumEditNL()
        Me.bTopIndexLabel = New SellaVia.Windows.IndexLabel()
        Me.hTopNumEditNL = New SellaVia.Windows.NumEditNL()
        Me.hTopIndexLabel = New SellaVia.Windows.IndexLabel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.constrainedSlabRadioButton = New System.Windows.Forms.RadioButton()
        Me.hingedSlabRadioButton = New System.Windows.Forms.RadioButton()
        Me.connectionSlabLabel = New System.Windows.Forms.Label()
        Me.ESlabNumEditNL = New SellaVia.Windows.NumEditNL()
        Me.ESlabIndexLabel = New SellaVia.Windows.IndexLabel()
        Me.dSlabNumEditNL = New SellaVia.Windows.NumEditNL()
        Me.dSlabIndexLabel = New SellaVia.Windows.IndexLabel()
        Me.bSlabNumEditNL = New SellaVia.Windows.NumEditNL()
        Me.bSlabIndexLabel = New SellaVia.Windows.IndexLabel()
        Me.HSlabNumEditNL = New SellaVia.Windows.NumEditNL()
        Me.hSlabIndexLabel = New SellaVia.Windows.IndexLabel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.constrainedBottomRadioButton = New System.Windows.Forms.RadioButton()
        Me.hingedBottomRadioButton = New System.Windows.Forms.RadioButton()
        Me.connectionBottomLabel = New System.Windows.Forms.Label()
        Me.EBottomNumEditNL = New SellaVia.Windows.NumEditNL()
        Me.EBottomIndexLabel = New SellaVia.Windows.IndexLabel()
        Me.dBottomNumEditNL = New SellaVia.Windows.NumEditNL()
        Me.dBottomIndexLabel = New SellaVia.Windows.IndexLabel()
        Me.bBottomNumEditNL = New SellaVia.Windows.NumEditNL()
        Me.bBottomIndexLabel = New SellaVia.Windows.IndexLabel()
        Me.hBottomNumEditNL = New SellaVia.Windows.NumEditNL()
        Me.hBottomIndexLabel = New SellaVia.Windows.IndexLabel()
        Me.CvzLabel = New SellaVia.Windows.IndexLabel()
        Me.CvzResultLabel = New System.Windows.Forms.Label()
        Me.CmResultLabel = New System.Windows.Forms.Label()
        Me.CmLabel = New SellaVia.Windows.IndexLabel()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.AbortButton = New System.Windows.Forms.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.HoImageIndexLabel = New SellaVia.Windows.IndexLabel()
        Me.HuImageIndexLabel = New SellaVia.Windows.IndexLabel()
        Me.dDImageIndexLabel = New SellaVia.Windows.IndexLabel()
        Me.LDImageIndexLabel = New SellaVia.Windows.IndexLabel()
        Me.doImageIndexLabel = New SellaVia.Windows.IndexLabel()
        Me.duImageIndexLabel = New SellaVia.Windows.IndexLabel()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TopGroupBox.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'TopGroupBox
        '
        Me.TopGroupBox.Controls.Add(Me.constrainedTopRadioButton)
        Me.TopGroupBox.Controls.Add(Me.hingedTopRadioButton)
        Me.TopGroupBox.Controls.Add(Me.connectionTopLabel)
        Me.TopGroupBox.Controls.Add(Me.ETopNumEditNL)
        Me.TopGroupBox.Controls.Add(Me.ETopIndexLabel)
        Me.TopGroupBox.Controls.Add(Me.dTopNumEditNL)
        Me.TopGroupBox.Controls.Add(Me.dTopIndexLabel)
        Me.TopGroupBox.Controls.Add(Me.bTopNumEditNL)
        Me.TopGroupBox.Controls.Add(Me.bTopIndexLabel)
        Me.TopGroupBox.Controls.Add(Me.hTopNumEditNL)
        Me.TopGroupBox.Controls.Add(Me.hTopIndexLabel)
        resources.ApplyResources(Me.TopGroupBox, "TopGroupBox")
        Me.TopGroupBox.Name = "TopGroupBox"
        Me.TopGroupBox.TabStop = False
        '
        'constrainedTopRadioButton
        '
        resources.ApplyResources(Me.constrainedTopRadioButton, "constrainedTopRadioButton")
        Me.constrainedTopRadioButton.Name = "constrainedTopRadioButton"
        Me.constrainedTopRadioButton.TabStop = True
        Me.constrainedTopRadioButton.UseVisualStyleBackColor = True
        '
        'hingedTopRadioButton
        '
        resources.ApplyResources(Me.hingedTopRadioButton, "hingedTopRadioButton")
        Me.hingedTopRadioButton.Name = "hingedTopRadioButton"
        Me.hingedTopRadioButton.TabStop = True
        Me.hingedTopRadioButton.UseVisualStyleBackColor = True
        '
        'connectionTopLabel
        '
        resources.ApplyResources(Me.connectionTopLabel, "connectionTopLabel")
        Me.connectionTopLabel.Name = "connectionTopLabel"
        '
        'ETopNumEditNL
        '
        resources.ApplyResources(Me.ETopNumEditNL, "ETopNumEditNL")
        Me.ETopNumEditNL.Name = "ETopNumEditNL"
        Me.ETopNumEditNL.Value = 0.0R
        Me.ETopNumEditNL.ValueType = SellaVia.Windows.NumEditNL.EditType.Standard
        '
        'ETopIndexLabel
        '
        resources.ApplyResources(Me.ETopIndexLabel, "ETopIndexLabel")
        Me.ETopIndexLabel.BackColor = System.Drawing.Color.Transparent
        Me.ETopIndexLabel.Name = "ETopIndexLabel"
        Me.ETopIndexLabel.TabStop = False
        '
        'dTopNumEditNL
        '
        resources.ApplyResources(Me.dTopNumEditNL, "dTopNumEditNL")
        Me.dTopNumEditNL.Name = "dTopNumEditNL"
        Me.dTopNumEditNL.Value = 0.0R
        Me.dTopNumEditNL.ValueType = SellaVia.Windows.NumEditNL.EditType.Standard
        '
        'dTopIndexLabel
        '
        resources.ApplyResources(Me.dTopIndexLabel, "dTopIndexLabel")
        Me.dTopIndexLabel.BackColor = System.Drawing.Color.Transparent
        Me.dTopIndexLabel.Name = "dTopIndexLabel"
        Me.dTopIndexLabel.TabStop = False
        '
        'bTopNumEditNL
        '
        resources.ApplyResources(Me.bTopNumEditNL, "bTopNumEditNL")
        Me.bTopNumEditNL.Name = "bTopNumEditNL"
        Me.bTopNumEditNL.Value = 0.0R
        Me.bTopNumEditNL.ValueType = SellaVia.Windows.NumEditNL.EditType.Standard
        '
        'bTopIndexLabel
        '
        resources.ApplyResources(Me.bTopIndexLabel, "bTopIndexLabel")
        Me.bTopIndexLabel.BackColor = System.Drawing.Color.Transparent
        Me.bTopIndexLabel.Name = "bTopIndexLabel"
        Me.bTopIndexLabel.TabStop = False
        '
        'hTopNumEditNL
        '
        resources.ApplyResources(Me.hTopNumEditNL, "hTopNumEditNL")
        Me.hTopNumEditNL.Name = "hTopNumEditNL"
        Me.hTopNumEditNL.Value = 0.0R
        Me.hTopNumEditNL.ValueType = SellaVia.Windows.NumEditNL.EditType.Standard
        '
        'hTopIndexLabel
        '
        resources.ApplyResources(Me.hTopIndexLabel, "hTopIndexLabel")
        Me.hTopIndexLabel.BackColor = System.Drawing.Color.Transparent
        Me.hTopIndexLabel.Name = "hTopIndexLabel"
        Me.hTopIndexLabel.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.constrainedSlabRadioButton)
        Me.GroupBox1.Controls.Add(Me.hingedSlabRadioButton)
        Me.GroupBox1.Controls.Add(Me.connectionSlabLabel)
        Me.GroupBox1.Controls.Add(Me.ESlabNumEditNL)
        Me.GroupBox1.Controls.Add(Me.ESlabIndexLabel)
        Me.GroupBox1.Controls.Add(Me.dSlabNumEditNL)
        Me.GroupBox1.Controls.Add(Me.dSlabIndexLabel)
        Me.GroupBox1.Controls.Add(Me.bSlabNumEditNL)
        Me.GroupBox1.Controls.Add(Me.bSlabIndexLabel)
        Me.GroupBox1.Controls.Add(Me.HSlabNumEditNL)
        Me.GroupBox1.Controls.Add(Me.hSlabIndexLabel)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'constrainedSlabRadioButton
        '
        resources.ApplyResources(Me.constrainedSlabRadioButton, "constrainedSlabRadioButton")
        Me.constrainedSlabRadioButton.Name = "constrainedSlabRadioButton"
        Me.constrainedSlabRadioButton.TabStop = True
        Me.constrainedSlabRadioButton.UseVisualStyleBackColor = True
        '
        'hingedSlabRadioButton
        '
        resources.ApplyResources(Me.hingedSlabRadioButton, "hingedSlabRadioButton")
        Me.hingedSlabRadioButton.Name = "hingedSlabRadioButton"
        Me.hingedSlabRadioButton.TabStop = True
        Me.hingedSlabRadioButton.UseVisualStyleBackColor = True
        '
        'connectionSlabLabel
        '
        resources.ApplyResources(Me.connectionSlabLabel, "connectionSlabLabel")
        Me.connectionSlabLabel.Name = "connectionSlabLabel"
        '
        'ESlabNumEditNL
        '
        resources.ApplyResources(Me.ESlabNumEditNL, "ESlabNumEditNL")
        Me.ESlabNumEditNL.Name = "ESlabNumEditNL"
        Me.ESlabNumEditNL.Value = 0.0R
        Me.ESlabNumEditNL.ValueType = SellaVia.Windows.NumEditNL.EditType.Standard
        '
        'ESlabIndexLabel
        '
        resources.ApplyResources(Me.ESlabIndexLabel, "ESlabIndexLabel")
        Me.ESlabIndexLabel.BackColor = System.Drawing.Color.Transparent
        Me.ESlabIndexLabel.Name = "ESlabIndexLabel"
        Me.ESlabIndexLabel.TabStop = False
        '
        'dSlabNumEditNL
        '
        resources.ApplyResources(Me.dSlabNumEditNL, "dSlabNumEditNL")
        Me.dSlabNumEditNL.Name = "dSlabNumEditNL"
        Me.dSlabNumEditNL.Value = 0.0R
        Me.dSlabNumEditNL.ValueType = SellaVia.Windows.NumEditNL.EditType.Standard
        '
        'dSlabIndexLabel
        '
        resources.ApplyResources(Me.dSlabIndexLabel, "dSlabIndexLabel")
        Me.dSlabIndexLabel.BackColor = System.Drawing.Color.Transparent
        Me.dSlabIndexLabel.Name = "dSlabIndexLabel"
        Me.dSlabIndexLabel.TabStop = False
        '
        'bSlabNumEditNL
        '
        resources.ApplyResources(Me.bSlabNumEditNL, "bSlabNumEditNL")
        Me.bSlabNumEditNL.Name = "bSlabNumEditNL"
        Me.bSlabNumEditNL.Value = 0.0R
        Me.bSlabNumEditNL.ValueType = SellaVia.Windows.NumEditNL.EditType.Standard
        '
        'bSlabIndexLabel
        '
        resources.ApplyResources(Me.bSlabIndexLabel, "bSlabIndexLabel")
        Me.bSlabIndexLabel.BackColor = System.Drawing.Color.Transparent
        Me.bSlabIndexLabel.Name = "bSlabIndexLabel"
        Me.bSlabIndexLabel.TabStop = False
        '
        'HSlabNumEditNL
        '
        resources.ApplyResources(Me.HSlabNumEditNL, "HSlabNumEditNL")
        Me.HSlabNumEditNL.Name = "HSlabNumEditNL"
        Me.HSlabNumEditNL.Value = 0.0R
        Me.HSlabNumEditNL.ValueType = SellaVia.Windows.NumEditNL.EditType.Standard
        '
        'hSlabIndexLabel
        '
        resources.ApplyResources(Me.hSlabIndexLabel, "hSlabIndexLabel")
        Me.hSlabIndexLabel.BackColor = System.Drawing.Color.Transparent
        Me.hSlabIndexLabel.Name = "hSlabIndexLabel"
        Me.hSlabIndexLabel.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.constrainedBottomRadioButton)
        Me.GroupBox2.Controls.Add(Me.hingedBottomRadioButton)
        Me.GroupBox2.Controls.Add(Me.connectionBottomLabel)
        Me.GroupBox2.Controls.Add(Me.EBottomNumEditNL)
        Me.GroupBox2.Controls.Add(Me.EBottomIndexLabel)
        Me.GroupBox2.Controls.Add(Me.dBottomNumEditNL)
        Me.GroupBox2.Controls.Add(Me.dBottomIndexLabel)
        Me.GroupBox2.Controls.Add(Me.bBottomNumEditNL)
        Me.GroupBox2.Controls.Add(Me.bBottomIndexLabel)
        Me.GroupBox2.Controls.Add(Me.hBottomNumEditNL)
        Me.GroupBox2.Controls.Add(Me.hBottomIndexLabel)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'constrainedBottomRadioButton
        '
        resources.ApplyResources(Me.constrainedBottomRadioButton, "constrainedBottomRadioButton")
        Me.constrainedBottomRadioButton.Name = "constrainedBottomRadioButton"
        Me.constrainedBottomRadioButton.TabStop = True
        Me.constrainedBottomRadioButton.UseVisualStyleBackColor = True
        '
        'hingedBottomRadioButton
        '
        resources.ApplyResources(Me.hingedBottomRadioButton, "hingedBottomRadioButton")
        Me.hingedBottomRadioButton.Name = "hingedBottomRadioButton"
        Me.hingedBottomRadioButton.TabStop = True
        Me.hingedBottomRadioButton.UseVisualStyleBackColor = True
        '
        'connectionBottomLabel
        '
        resources.ApplyResources(Me.connectionBottomLabel, "connectionBottomLabel")
        Me.connectionBottomLabel.Name = "connectionBottomLabel"
        '
        'EBottomNumEditNL
        '
        resources.ApplyResources(Me.EBottomNumEditNL, "EBottomNumEditNL")
        Me.EBottomNumEditNL.Name = "EBottomNumEditNL"
        Me.EBottomNumEditNL.Value = 0.0R
        Me.EBottomNumEditNL.ValueType = SellaVia.Windows.NumEditNL.EditType.Standard
        '
        'EBottomIndexLabel
        '
        resources.ApplyResources(Me.EBottomIndexLabel, "EBottomIndexLabel")
        Me.EBottomIndexLabel.BackColor = System.Drawing.Color.Transparent
        Me.EBottomIndexLabel.Name = "EBottomIndexLabel"
        Me.EBottomIndexLabel.TabStop = False
        '
        'dBottomNumEditNL
        '
        resources.ApplyResources(Me.dBottomNumEditNL, "dBottomNumEditNL")
        Me.dBottomNumEditNL.Name = "dBottomNumEditNL"
        Me.dBottomNumEditNL.Value = 0.0R
        Me.dBottomNumEditNL.ValueType = SellaVia.Windows.NumEditNL.EditType.Standard
        '
        'dBottomIndexLabel
        '
        resources.ApplyResources(Me.dBottomIndexLabel, "dBottomIndexLabel")
        Me.dBottomIndexLabel.BackColor = System.Drawing.Color.Transparent
        Me.dBottomIndexLabel.Name = "dBottomIndexLabel"
        Me.dBottomIndexLabel.TabStop = False
        '
        'bBottomNumEditNL
        '
        resources.ApplyResources(Me.bBottomNumEditNL, "bBottomNumEditNL")
        Me.bBottomNumEditNL.Name = "bBottomNumEditNL"
        Me.bBottomNumEditNL.Value = 0.0R
        Me.bBottomNumEditNL.ValueType = SellaVia.Windows.NumEditNL.EditType.Standard
        '
        'bBottomIndexLabel
        '
        resources.ApplyResources(Me.bBottomIndexLabel, "bBottomIndexLabel")
        Me.bBottomIndexLabel.BackColor = System.Drawing.Color.Transparent
        Me.bBottomIndexLabel.Name = "bBottomIndexLabel"
        Me.bBottomIndexLabel.TabStop = False
        '
        'hBottomNumEditNL
        '
        resources.ApplyResources(Me.hBottomNumEditNL, "hBottomNumEditNL")
        Me.hBottomNumEditNL.Name = "hBottomNumEditNL"
        Me.hBottomNumEditNL.Value = 0.0R
        Me.hBottomNumEditNL.ValueType = SellaVia.Windows.NumEditNL.EditType.Standard
        '
        'hBottomIndexLabel
        '
        resources.ApplyResources(Me.hBottomIndexLabel, "hBottomIndexLabel")
        Me.hBottomIndexLabel.BackColor = System.Drawing.Color.Transparent
        Me.hBottomIndexLabel.Name = "hBottomIndexLabel"
        Me.hBottomIndexLabel.TabStop = False
        '
        'CvzLabel
        '
        resources.ApplyResources(Me.CvzLabel, "CvzLabel")
        Me.CvzLabel.Name = "CvzLabel"
        '
        'CvzResultLabel
        '
        resources.ApplyResources(Me.CvzResultLabel, "CvzResultLabel")
        Me.CvzResultLabel.Name = "CvzResultLabel"
        '
        'CmResultLabel
        '
        resources.ApplyResources(Me.CmResultLabel, "CmResultLabel")
        Me.CmResultLabel.Name = "CmResultLabel"
        '
        'CmLabel
        '
        resources.ApplyResources(Me.CmLabel, "CmLabel")
        Me.CmLabel.Name = "CmLabel"
        '
        'OkButton
        '
        resources.ApplyResources(Me.OkButton, "OkButton")
        Me.OkButton.Name = "OkButton"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'AbortButton
        '
        Me.AbortButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.AbortButton, "AbortButton")
        Me.AbortButton.Name = "AbortButton"
        Me.AbortButton.UseVisualStyleBackColor = True
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'HoImageIndexLabel
        '
        resources.ApplyResources(Me.HoImageIndexLabel, "HoImageIndexLabel")
        Me.HoImageIndexLabel.BackColor = System.Drawing.Color.Transparent
        Me.HoImageIndexLabel.Name = "HoImageIndexLabel"
        Me.HoImageIndexLabel.TabStop = False
        '
        'HuImageIndexLabel
        '
        resources.ApplyResources(Me.HuImageIndexLabel, "HuImageIndexLabel")
        Me.HuImageIndexLabel.BackColor = System.Drawing.Color.Transparent
        Me.HuImageIndexLabel.Name = "HuImageIndexLabel"
        Me.HuImageIndexLabel.TabStop = False
        '
        'dDImageIndexLabel
        '
        resources.ApplyResources(Me.dDImageIndexLabel, "dDImageIndexLabel")
        Me.dDImageIndexLabel.BackColor = System.Drawing.Color.Transparent
        Me.dDImageIndexLabel.Name = "dDImageIndexLabel"
        Me.dDImageIndexLabel.TabStop = False
        '
        'LDImageIndexLabel
        '
        resources.ApplyResources(Me.LDImageIndexLabel, "LDImageIndexLabel")
        Me.LDImageIndexLabel.BackColor = System.Drawing.Color.Transparent
        Me.LDImageIndexLabel.Name = "LDImageIndexLabel"
        Me.LDImageIndexLabel.TabStop = False
        '
        'doImageIndexLabel
        '
        resources.ApplyResources(Me.doImageIndexLabel, "doImageIndexLabel")
        Me.doImageIndexLabel.BackColor = System.Drawing.Color.Transparent
        Me.doImageIndexLabel.Name = "doImageIndexLabel"
        Me.doImageIndexLabel.TabStop = False
        '
        'duImageIndexLabel
        '
        resources.ApplyResources(Me.duImageIndexLabel, "duImageIndexLabel")
        Me.duImageIndexLabel.BackColor = System.Drawing.Color.Transparent
        Me.duImageIndexLabel.Name = "duImageIndexLabel"
        Me.duImageIndexLabel.TabStop = False
        '
        'frmSpringConstantWizard
        '
        Me.AcceptButton = Me.OkButton
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.AbortButton
        Me.Controls.Add(Me.duImageIndexLabel)
        Me.Controls.Add(Me.doImageIndexLabel)
        Me.Controls.Add(Me.LDImageIndexLabel)
        Me.Controls.Add(Me.dDImageIndexLabel)
        Me.Controls.Add(Me.HuImageIndexLabel)
        Me.Controls.Add(Me.HoImageIndexLabel)
        Me.Controls.Add(Me.AbortButton)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.CmResultLabel)
        Me.Controls.Add(Me.CmLabel)
        Me.Controls.Add(Me.CvzResultLabel)
        Me.Controls.Add(Me.CvzLabel)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TopGroupBox)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSpringConstantWizard"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TopGroupBox.ResumeLayout(False)
        Me.TopGroupBox.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents TopGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ETopNumEditNL As SellaVia.Windows.NumEditNL
    Friend WithEvents ETopIndexLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents dTopNumEditNL As SellaVia.Windows.NumEditNL
    Friend WithEvents dTopIndexLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents bTopNumEditNL As SellaVia.Windows.NumEditNL
    Friend WithEvents bTopIndexLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents hTopNumEditNL As SellaVia.Windows.NumEditNL
    Friend WithEvents hTopIndexLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents constrainedTopRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents hingedTopRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents connectionTopLabel As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents constrainedSlabRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents hingedSlabRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents connectionSlabLabel As System.Windows.Forms.Label
    Friend WithEvents ESlabNumEditNL As SellaVia.Windows.NumEditNL
    Friend WithEvents ESlabIndexLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents dSlabNumEditNL As SellaVia.Windows.NumEditNL
    Friend WithEvents dSlabIndexLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents bSlabNumEditNL As SellaVia.Windows.NumEditNL
    Friend WithEvents bSlabIndexLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents HSlabNumEditNL As SellaVia.Windows.NumEditNL
    Friend WithEvents hSlabIndexLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents constrainedBottomRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents hingedBottomRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents connectionBottomLabel As System.Windows.Forms.Label
    Friend WithEvents EBottomNumEditNL As SellaVia.Windows.NumEditNL
    Friend WithEvents EBottomIndexLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents dBottomNumEditNL As SellaVia.Windows.NumEditNL
    Friend WithEvents dBottomIndexLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents bBottomNumEditNL As SellaVia.Windows.NumEditNL
    Friend WithEvents bBottomIndexLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents hBottomNumEditNL As SellaVia.Windows.NumEditNL
    Friend WithEvents hBottomIndexLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents CvzLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents CvzResultLabel As System.Windows.Forms.Label
    Friend WithEvents CmResultLabel As System.Windows.Forms.Label
    Friend WithEvents CmLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents AbortButton As System.Windows.Forms.Button
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents HoImageIndexLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents duImageIndexLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents doImageIndexLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents LDImageIndexLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents dDImageIndexLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents HuImageIndexLabel As SellaVia.Windows.IndexLabel
End Class
