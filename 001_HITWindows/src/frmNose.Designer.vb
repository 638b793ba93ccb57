<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNose
    Inherits HIT.Windows.frmViewBase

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNose))
        Me.NosePanel = New System.Windows.Forms.Panel()
        Me.Line3D1 = New SellaVia.Windows.Line3D()
        Me.nbLabel = New SellaVia.Windows.IndexLabel()
        Me.nbNumEdit = New SellaVia.Windows.NumEditNL()
        Me.ntLabel = New SellaVia.Windows.IndexLabel()
        Me.ntNumEdit = New SellaVia.Windows.NumEditNL()
        Me.nhComboBox = New System.Windows.Forms.ComboBox()
        Me.hNoseLabel = New SellaVia.Windows.IndexLabel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.NosePanel.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'NosePanel
        '
        Me.NosePanel.Controls.Add(Me.Line3D1)
        Me.NosePanel.Controls.Add(Me.nbLabel)
        Me.NosePanel.Controls.Add(Me.nbNumEdit)
        Me.NosePanel.Controls.Add(Me.ntLabel)
        Me.NosePanel.Controls.Add(Me.ntNumEdit)
        Me.NosePanel.Controls.Add(Me.nhComboBox)
        Me.NosePanel.Controls.Add(Me.hNoseLabel)
        Me.NosePanel.Controls.Add(Me.PictureBox1)
        resources.ApplyResources(Me.NosePanel, "NosePanel")
        Me.NosePanel.Name = "NosePanel"
        '
        'Line3D1
        '
        Me.Line3D1.Color1 = System.Drawing.Color.Gray
        Me.Line3D1.Color2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        resources.ApplyResources(Me.Line3D1, "Line3D1")
        Me.Line3D1.Name = "Line3D1"
        Me.Line3D1.TabStop = False
        '
        'nbLabel
        '
        resources.ApplyResources(Me.nbLabel, "nbLabel")
        Me.nbLabel.BackColor = System.Drawing.Color.Transparent
        Me.nbLabel.Name = "nbLabel"
        Me.nbLabel.TabStop = False
        '
        'nbNumEdit
        '
        resources.ApplyResources(Me.nbNumEdit, "nbNumEdit")
        Me.nbNumEdit.Name = "nbNumEdit"
        Me.nbNumEdit.Value = 0.0R
        Me.nbNumEdit.ValueType = SellaVia.Windows.NumEditNL.EditType.N3
        '
        'ntLabel
        '
        resources.ApplyResources(Me.ntLabel, "ntLabel")
        Me.ntLabel.BackColor = System.Drawing.Color.Transparent
        Me.ntLabel.Name = "ntLabel"
        Me.ntLabel.TabStop = False
        '
        'ntNumEdit
        '
        resources.ApplyResources(Me.ntNumEdit, "ntNumEdit")
        Me.ntNumEdit.Name = "ntNumEdit"
        Me.ntNumEdit.Value = 0.0R
        Me.ntNumEdit.ValueType = SellaVia.Windows.NumEditNL.EditType.N3
        '
        'nhComboBox
        '
        Me.nhComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.nhComboBox.FormattingEnabled = True
        resources.ApplyResources(Me.nhComboBox, "nhComboBox")
        Me.nhComboBox.Name = "nhComboBox"
        '
        'hNoseLabel
        '
        resources.ApplyResources(Me.hNoseLabel, "hNoseLabel")
        Me.hNoseLabel.BackColor = System.Drawing.Color.Transparent
        Me.hNoseLabel.Name = "hNoseLabel"
        Me.hNoseLabel.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'frmNose
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.NosePanel)
        Me.Name = "frmNose"
        Me.NosePanel.ResumeLayout(False)
        Me.NosePanel.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents NosePanel As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Line3D1 As SellaVia.Windows.Line3D
    Friend WithEvents nbLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents nbNumEdit As SellaVia.Windows.NumEditNL
    Friend WithEvents ntLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents ntNumEdit As SellaVia.Windows.NumEditNL
    Friend WithEvents nhComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents hNoseLabel As SellaVia.Windows.IndexLabel

End Class
