<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHhitInput
    Inherits HIT.Windows.frmViewBase

    'Die Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHhitInput))
        Me.hHitPanel = New System.Windows.Forms.Panel()
        Me.LinePanel = New System.Windows.Forms.Panel()
        Me.Line3D1 = New SellaVia.Windows.Line3D()
        Me.vContainerPanel = New System.Windows.Forms.Panel()
        Me.vLabel = New SellaVia.Windows.IndexLabel()
        Me.vNumEdit = New SellaVia.Windows.NumEditNL()
        Me.hContainerPanel = New System.Windows.Forms.Panel()
        Me.hLabel = New SellaVia.Windows.IndexLabel()
        Me.hNumEdit = New SellaVia.Windows.NumEditNL()
        Me.hHitContainerPanel = New System.Windows.Forms.Panel()
        Me.hHITLabel = New SellaVia.Windows.IndexLabel()
        Me.hHitComboBox = New System.Windows.Forms.ComboBox()
        Me.hHitPanel.SuspendLayout()
        Me.LinePanel.SuspendLayout()
        Me.vContainerPanel.SuspendLayout()
        Me.hContainerPanel.SuspendLayout()
        Me.hHitContainerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'hHitPanel
        '
        resources.ApplyResources(Me.hHitPanel, "hHitPanel")
        Me.hHitPanel.BackColor = System.Drawing.Color.Transparent
        Me.hHitPanel.Controls.Add(Me.LinePanel)
        Me.hHitPanel.Controls.Add(Me.vContainerPanel)
        Me.hHitPanel.Controls.Add(Me.hContainerPanel)
        Me.hHitPanel.Controls.Add(Me.hHitContainerPanel)
        Me.hHitPanel.Name = "hHitPanel"
        '
        'LinePanel
        '
        Me.LinePanel.Controls.Add(Me.Line3D1)
        resources.ApplyResources(Me.LinePanel, "LinePanel")
        Me.LinePanel.Name = "LinePanel"
        '
        'Line3D1
        '
        resources.ApplyResources(Me.Line3D1, "Line3D1")
        Me.Line3D1.Color1 = System.Drawing.Color.Gray
        Me.Line3D1.Color2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Line3D1.Name = "Line3D1"
        Me.Line3D1.TabStop = False
        '
        'vContainerPanel
        '
        Me.vContainerPanel.Controls.Add(Me.vLabel)
        Me.vContainerPanel.Controls.Add(Me.vNumEdit)
        resources.ApplyResources(Me.vContainerPanel, "vContainerPanel")
        Me.vContainerPanel.Name = "vContainerPanel"
        '
        'vLabel
        '
        resources.ApplyResources(Me.vLabel, "vLabel")
        Me.vLabel.BackColor = System.Drawing.Color.Transparent
        Me.vLabel.Name = "vLabel"
        Me.vLabel.TabStop = False
        '
        'vNumEdit
        '
        resources.ApplyResources(Me.vNumEdit, "vNumEdit")
        Me.vNumEdit.Name = "vNumEdit"
        Me.vNumEdit.Value = 0.0R
        Me.vNumEdit.ValueType = SellaVia.Windows.NumEditNL.EditType.Linear
        '
        'hContainerPanel
        '
        Me.hContainerPanel.Controls.Add(Me.hLabel)
        Me.hContainerPanel.Controls.Add(Me.hNumEdit)
        resources.ApplyResources(Me.hContainerPanel, "hContainerPanel")
        Me.hContainerPanel.Name = "hContainerPanel"
        '
        'hLabel
        '
        resources.ApplyResources(Me.hLabel, "hLabel")
        Me.hLabel.BackColor = System.Drawing.Color.Transparent
        Me.hLabel.Name = "hLabel"
        Me.hLabel.TabStop = False
        '
        'hNumEdit
        '
        resources.ApplyResources(Me.hNumEdit, "hNumEdit")
        Me.hNumEdit.Name = "hNumEdit"
        Me.hNumEdit.Value = 0.0R
        Me.hNumEdit.ValueType = SellaVia.Windows.NumEditNL.EditType.Linear
        '
        'hHitContainerPanel
        '
        Me.hHitContainerPanel.Controls.Add(Me.hHITLabel)
        Me.hHitContainerPanel.Controls.Add(Me.hHitComboBox)
        resources.ApplyResources(Me.hHitContainerPanel, "hHitContainerPanel")
        Me.hHitContainerPanel.Name = "hHitContainerPanel"
        '
        'hHITLabel
        '
        resources.ApplyResources(Me.hHITLabel, "hHITLabel")
        Me.hHITLabel.BackColor = System.Drawing.Color.Transparent
        Me.hHITLabel.Name = "hHITLabel"
        Me.hHITLabel.TabStop = False
        '
        'hHitComboBox
        '
        resources.ApplyResources(Me.hHitComboBox, "hHitComboBox")
        Me.hHitComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.hHitComboBox.FormattingEnabled = True
        Me.hHitComboBox.Name = "hHitComboBox"
        '
        'frmHhitInput
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.hHitPanel)
        Me.Name = "frmHhitInput"
        Me.hHitPanel.ResumeLayout(False)
        Me.LinePanel.ResumeLayout(False)
        Me.vContainerPanel.ResumeLayout(False)
        Me.vContainerPanel.PerformLayout()
        Me.hContainerPanel.ResumeLayout(False)
        Me.hContainerPanel.PerformLayout()
        Me.hHitContainerPanel.ResumeLayout(False)
        Me.hHitContainerPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents hHitPanel As System.Windows.Forms.Panel
    Friend WithEvents hHitComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents hHITLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents vLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents vNumEdit As SellaVia.Windows.NumEditNL
    Friend WithEvents hLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents hNumEdit As SellaVia.Windows.NumEditNL
    Friend WithEvents Line3D1 As SellaVia.Windows.Line3D
    Friend WithEvents hHitContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents vContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents hContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents LinePanel As System.Windows.Forms.Panel

End Class
