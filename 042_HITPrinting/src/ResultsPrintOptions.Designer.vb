<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ResultsPrintOptions
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ResultsPrintOptions))
        Me.PrintPreviewControl1 = New System.Windows.Forms.PrintPreviewControl()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.OkBtn = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.LanguageImageComboBox = New System.Windows.Forms.ImageCombo()
        Me.LongCalculation = New System.Windows.Forms.CheckBox()
        Me.CuttingForcesWithCoverlineCheckBox = New System.Windows.Forms.CheckBox()
        Me.SystemCheckBox = New System.Windows.Forms.CheckBox()
        Me.BearingCheckBox = New System.Windows.Forms.CheckBox()
        Me.LoadCheckBox = New System.Windows.Forms.CheckBox()
        Me.SideEnabledCheckBox = New System.Windows.Forms.CheckBox()
        Me.Line3D2 = New SellaVia.Windows.Line3D()
        Me.IndexTextBox = New System.Windows.Forms.TextBox()
        Me.SideNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.ChapterTextBox = New System.Windows.Forms.TextBox()
        Me.IndexLabel = New System.Windows.Forms.Label()
        Me.SideLabel = New System.Windows.Forms.Label()
        Me.ChapterLabel = New System.Windows.Forms.Label()
        Me.BuildingPhysicsCheckBox = New System.Windows.Forms.CheckBox()
        Me.Line3D1 = New SellaVia.Windows.Line3D()
        Me.ColorBlackWhiteCheckBox = New System.Windows.Forms.CheckBox()
        Me.OptimizedForFaxCheckBox = New System.Windows.Forms.CheckBox()
        Me.GraphicCheckBox = New System.Windows.Forms.CheckBox()
        Me.ResultCheckBox = New System.Windows.Forms.CheckBox()
        Me.InputCheckBox = New System.Windows.Forms.CheckBox()
        Me.AddressLabel = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        CType(Me.SideNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PrintPreviewControl1
        '
        resources.ApplyResources(Me.PrintPreviewControl1, "PrintPreviewControl1")
        Me.PrintPreviewControl1.AutoZoom = False
        Me.PrintPreviewControl1.BackColor = System.Drawing.SystemColors.Control
        Me.PrintPreviewControl1.Name = "PrintPreviewControl1"
        Me.PrintPreviewControl1.Zoom = 0.30000001192092896R
        '
        'CancelBtn
        '
        resources.ApplyResources(Me.CancelBtn, "CancelBtn")
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Name = "CancelBtn"
        '
        'OkBtn
        '
        resources.ApplyResources(Me.OkBtn, "OkBtn")
        Me.OkBtn.Name = "OkBtn"
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.AddressLabel)
        Me.GroupBox1.Controls.Add(Me.LanguageImageComboBox)
        Me.GroupBox1.Controls.Add(Me.LongCalculation)
        Me.GroupBox1.Controls.Add(Me.CuttingForcesWithCoverlineCheckBox)
        Me.GroupBox1.Controls.Add(Me.SystemCheckBox)
        Me.GroupBox1.Controls.Add(Me.BearingCheckBox)
        Me.GroupBox1.Controls.Add(Me.LoadCheckBox)
        Me.GroupBox1.Controls.Add(Me.SideEnabledCheckBox)
        Me.GroupBox1.Controls.Add(Me.Line3D2)
        Me.GroupBox1.Controls.Add(Me.IndexTextBox)
        Me.GroupBox1.Controls.Add(Me.SideNumericUpDown)
        Me.GroupBox1.Controls.Add(Me.ChapterTextBox)
        Me.GroupBox1.Controls.Add(Me.IndexLabel)
        Me.GroupBox1.Controls.Add(Me.SideLabel)
        Me.GroupBox1.Controls.Add(Me.ChapterLabel)
        Me.GroupBox1.Controls.Add(Me.BuildingPhysicsCheckBox)
        Me.GroupBox1.Controls.Add(Me.Line3D1)
        Me.GroupBox1.Controls.Add(Me.ColorBlackWhiteCheckBox)
        Me.GroupBox1.Controls.Add(Me.OptimizedForFaxCheckBox)
        Me.GroupBox1.Controls.Add(Me.GraphicCheckBox)
        Me.GroupBox1.Controls.Add(Me.ResultCheckBox)
        Me.GroupBox1.Controls.Add(Me.InputCheckBox)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'LanguageImageComboBox
        '
        resources.ApplyResources(Me.LanguageImageComboBox, "LanguageImageComboBox")
        Me.LanguageImageComboBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.LanguageImageComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LanguageImageComboBox.Name = "LanguageImageComboBox"
        '
        'LongCalculation
        '
        resources.ApplyResources(Me.LongCalculation, "LongCalculation")
        Me.LongCalculation.Name = "LongCalculation"
        Me.LongCalculation.UseVisualStyleBackColor = True
        '
        'CuttingForcesWithCoverlineCheckBox
        '
        resources.ApplyResources(Me.CuttingForcesWithCoverlineCheckBox, "CuttingForcesWithCoverlineCheckBox")
        Me.CuttingForcesWithCoverlineCheckBox.Name = "CuttingForcesWithCoverlineCheckBox"
        Me.CuttingForcesWithCoverlineCheckBox.UseVisualStyleBackColor = True
        '
        'SystemCheckBox
        '
        resources.ApplyResources(Me.SystemCheckBox, "SystemCheckBox")
        Me.SystemCheckBox.Name = "SystemCheckBox"
        Me.SystemCheckBox.UseVisualStyleBackColor = True
        '
        'BearingCheckBox
        '
        resources.ApplyResources(Me.BearingCheckBox, "BearingCheckBox")
        Me.BearingCheckBox.Name = "BearingCheckBox"
        Me.BearingCheckBox.UseVisualStyleBackColor = True
        '
        'LoadCheckBox
        '
        resources.ApplyResources(Me.LoadCheckBox, "LoadCheckBox")
        Me.LoadCheckBox.Name = "LoadCheckBox"
        Me.LoadCheckBox.UseVisualStyleBackColor = True
        '
        'SideEnabledCheckBox
        '
        resources.ApplyResources(Me.SideEnabledCheckBox, "SideEnabledCheckBox")
        Me.SideEnabledCheckBox.Name = "SideEnabledCheckBox"
        '
        'Line3D2
        '
        resources.ApplyResources(Me.Line3D2, "Line3D2")
        Me.Line3D2.Color1 = System.Drawing.Color.Gray
        Me.Line3D2.Color2 = System.Drawing.Color.White
        Me.Line3D2.Name = "Line3D2"
        Me.Line3D2.TabStop = False
        '
        'IndexTextBox
        '
        resources.ApplyResources(Me.IndexTextBox, "IndexTextBox")
        Me.IndexTextBox.Name = "IndexTextBox"
        '
        'SideNumericUpDown
        '
        resources.ApplyResources(Me.SideNumericUpDown, "SideNumericUpDown")
        Me.SideNumericUpDown.Name = "SideNumericUpDown"
        '
        'ChapterTextBox
        '
        resources.ApplyResources(Me.ChapterTextBox, "ChapterTextBox")
        Me.ChapterTextBox.Name = "ChapterTextBox"
        '
        'IndexLabel
        '
        resources.ApplyResources(Me.IndexLabel, "IndexLabel")
        Me.IndexLabel.Name = "IndexLabel"
        '
        'SideLabel
        '
        resources.ApplyResources(Me.SideLabel, "SideLabel")
        Me.SideLabel.Name = "SideLabel"
        '
        'ChapterLabel
        '
        resources.ApplyResources(Me.ChapterLabel, "ChapterLabel")
        Me.ChapterLabel.Name = "ChapterLabel"
        '
        'BuildingPhysicsCheckBox
        '
        resources.ApplyResources(Me.BuildingPhysicsCheckBox, "BuildingPhysicsCheckBox")
        Me.BuildingPhysicsCheckBox.Name = "BuildingPhysicsCheckBox"
        '
        'Line3D1
        '
        resources.ApplyResources(Me.Line3D1, "Line3D1")
        Me.Line3D1.Color1 = System.Drawing.Color.Gray
        Me.Line3D1.Color2 = System.Drawing.Color.White
        Me.Line3D1.Name = "Line3D1"
        '
        'ColorBlackWhiteCheckBox
        '
        resources.ApplyResources(Me.ColorBlackWhiteCheckBox, "ColorBlackWhiteCheckBox")
        Me.ColorBlackWhiteCheckBox.Name = "ColorBlackWhiteCheckBox"
        '
        'OptimizedForFaxCheckBox
        '
        resources.ApplyResources(Me.OptimizedForFaxCheckBox, "OptimizedForFaxCheckBox")
        Me.OptimizedForFaxCheckBox.Name = "OptimizedForFaxCheckBox"
        '
        'GraphicCheckBox
        '
        resources.ApplyResources(Me.GraphicCheckBox, "GraphicCheckBox")
        Me.GraphicCheckBox.Name = "GraphicCheckBox"
        '
        'ResultCheckBox
        '
        resources.ApplyResources(Me.ResultCheckBox, "ResultCheckBox")
        Me.ResultCheckBox.Name = "ResultCheckBox"
        '
        'InputCheckBox
        '
        resources.ApplyResources(Me.InputCheckBox, "InputCheckBox")
        Me.InputCheckBox.Name = "InputCheckBox"
        '
        'AddressLabel
        '
        resources.ApplyResources(Me.AddressLabel, "AddressLabel")
        Me.AddressLabel.Name = "AddressLabel"
        '
        'ResultsPrintOptions
        '
        Me.AcceptButton = Me.OkBtn
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBtn
        Me.Controls.Add(Me.PrintPreviewControl1)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.OkBtn)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ResultsPrintOptions"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.SideNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PrintPreviewControl1 As System.Windows.Forms.PrintPreviewControl
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents OkBtn As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ColorBlackWhiteCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents OptimizedForFaxCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents GraphicCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ResultCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents InputCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Line3D1 As SellaVia.Windows.Line3D
    Friend WithEvents BuildingPhysicsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SideEnabledCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Line3D2 As SellaVia.Windows.Line3D
    Friend WithEvents IndexTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SideNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents ChapterTextBox As System.Windows.Forms.TextBox
    Friend WithEvents IndexLabel As System.Windows.Forms.Label
    Friend WithEvents SideLabel As System.Windows.Forms.Label
    Friend WithEvents ChapterLabel As System.Windows.Forms.Label
    Friend WithEvents BearingCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents LoadCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SystemCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents LongCalculation As System.Windows.Forms.CheckBox
    Friend WithEvents LanguageImageComboBox As System.Windows.Forms.ImageCombo
    Friend WithEvents CuttingForcesWithCoverlineCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents AddressLabel As System.Windows.Forms.Label
End Class
