<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGeoSlabInput
    Inherits HIT.Windows.frmViewBase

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGeoSlabInput))
        Me.SlabGeoPanel = New System.Windows.Forms.Panel()
        Me.NomCyPanel = New System.Windows.Forms.Panel()
        Me.NomCyLabel = New SellaVia.Windows.IndexLabel()
        Me.nomCyComboBox = New System.Windows.Forms.ComboBox()
        Me.B12Panel = New System.Windows.Forms.Panel()
        Me.B12Label = New SellaVia.Windows.IndexLabel()
        Me.B12NumEdit = New SellaVia.Windows.NumEditNL()
        Me.NomcPanel = New System.Windows.Forms.Panel()
        Me.NomCLabel = New SellaVia.Windows.IndexLabel()
        Me.nomCComboBox = New System.Windows.Forms.ComboBox()
        Me.LstPanel = New System.Windows.Forms.Panel()
        Me.LstLabel = New SellaVia.Windows.IndexLabel()
        Me.LstNumEdit = New SellaVia.Windows.NumEditNL()
        Me.LkyPanel = New System.Windows.Forms.Panel()
        Me.LkyLabel = New SellaVia.Windows.IndexLabel()
        Me.LkyNumEdit = New SellaVia.Windows.NumEditNL()
        Me.LkxPanel = New System.Windows.Forms.Panel()
        Me.LkxLabel = New SellaVia.Windows.IndexLabel()
        Me.LkxNumEdit = New SellaVia.Windows.NumEditNL()
        Me.LKPanel = New System.Windows.Forms.Panel()
        Me.LkLabel = New SellaVia.Windows.IndexLabel()
        Me.LkNumEdit = New SellaVia.Windows.NumEditNL()
        Me.LPanel = New SellaVia.Windows.ExpandablePanel()
        Me.tyNumEdit = New SellaVia.Windows.NumEditNL()
        Me.tyLabel = New SellaVia.Windows.IndexLabel()
        Me.LLabel = New SellaVia.Windows.IndexLabel()
        Me.LNumEdit = New SellaVia.Windows.NumEditNL()
        Me.BPanel = New SellaVia.Windows.ExpandablePanel()
        Me.txNumEdit = New SellaVia.Windows.NumEditNL()
        Me.txLabel = New SellaVia.Windows.IndexLabel()
        Me.BLabel = New SellaVia.Windows.IndexLabel()
        Me.BNumEdit = New SellaVia.Windows.NumEditNL()
        Me.CountPanel = New System.Windows.Forms.Panel()
        Me.CountLabel = New SellaVia.Windows.IndexLabel()
        Me.CountNumEdit = New SellaVia.Windows.NumEditNL()
        Me.Line3D1 = New SellaVia.Windows.Line3D()
        Me.SlabGeoPanel.SuspendLayout()
        Me.NomCyPanel.SuspendLayout()
        Me.B12Panel.SuspendLayout()
        Me.NomcPanel.SuspendLayout()
        Me.LstPanel.SuspendLayout()
        Me.LkyPanel.SuspendLayout()
        Me.LkxPanel.SuspendLayout()
        Me.LKPanel.SuspendLayout()
        Me.LPanel.SuspendLayout()
        Me.BPanel.SuspendLayout()
        Me.CountPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'SlabGeoPanel
        '
        resources.ApplyResources(Me.SlabGeoPanel, "SlabGeoPanel")
        Me.SlabGeoPanel.Controls.Add(Me.NomCyPanel)
        Me.SlabGeoPanel.Controls.Add(Me.B12Panel)
        Me.SlabGeoPanel.Controls.Add(Me.NomcPanel)
        Me.SlabGeoPanel.Controls.Add(Me.LstPanel)
        Me.SlabGeoPanel.Controls.Add(Me.LkyPanel)
        Me.SlabGeoPanel.Controls.Add(Me.LkxPanel)
        Me.SlabGeoPanel.Controls.Add(Me.LKPanel)
        Me.SlabGeoPanel.Controls.Add(Me.LPanel)
        Me.SlabGeoPanel.Controls.Add(Me.BPanel)
        Me.SlabGeoPanel.Controls.Add(Me.CountPanel)
        Me.SlabGeoPanel.Controls.Add(Me.Line3D1)
        Me.SlabGeoPanel.Name = "SlabGeoPanel"
        '
        'NomCyPanel
        '
        resources.ApplyResources(Me.NomCyPanel, "NomCyPanel")
        Me.NomCyPanel.BackColor = System.Drawing.Color.Transparent
        Me.NomCyPanel.Controls.Add(Me.NomCyLabel)
        Me.NomCyPanel.Controls.Add(Me.nomCyComboBox)
        Me.NomCyPanel.Name = "NomCyPanel"
        '
        'NomCyLabel
        '
        resources.ApplyResources(Me.NomCyLabel, "NomCyLabel")
        Me.NomCyLabel.BackColor = System.Drawing.Color.Transparent
        Me.NomCyLabel.Name = "NomCyLabel"
        Me.NomCyLabel.TabStop = False
        '
        'nomCyComboBox
        '
        resources.ApplyResources(Me.nomCyComboBox, "nomCyComboBox")
        Me.nomCyComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.nomCyComboBox.FormattingEnabled = True
        Me.nomCyComboBox.Items.AddRange(New Object() {resources.GetString("nomCyComboBox.Items"), resources.GetString("nomCyComboBox.Items1"), resources.GetString("nomCyComboBox.Items2")})
        Me.nomCyComboBox.Name = "nomCyComboBox"
        '
        'B12Panel
        '
        resources.ApplyResources(Me.B12Panel, "B12Panel")
        Me.B12Panel.BackColor = System.Drawing.Color.Transparent
        Me.B12Panel.Controls.Add(Me.B12Label)
        Me.B12Panel.Controls.Add(Me.B12NumEdit)
        Me.B12Panel.Name = "B12Panel"
        '
        'B12Label
        '
        resources.ApplyResources(Me.B12Label, "B12Label")
        Me.B12Label.BackColor = System.Drawing.Color.Transparent
        Me.B12Label.Name = "B12Label"
        Me.B12Label.TabStop = False
        '
        'B12NumEdit
        '
        resources.ApplyResources(Me.B12NumEdit, "B12NumEdit")
        Me.B12NumEdit.Name = "B12NumEdit"
        Me.B12NumEdit.Value = 0R
        Me.B12NumEdit.ValueType = SellaVia.Windows.NumEditNL.EditType.PositiveDouble
        '
        'NomcPanel
        '
        resources.ApplyResources(Me.NomcPanel, "NomcPanel")
        Me.NomcPanel.BackColor = System.Drawing.Color.Transparent
        Me.NomcPanel.Controls.Add(Me.NomCLabel)
        Me.NomcPanel.Controls.Add(Me.nomCComboBox)
        Me.NomcPanel.Name = "NomcPanel"
        '
        'NomCLabel
        '
        resources.ApplyResources(Me.NomCLabel, "NomCLabel")
        Me.NomCLabel.BackColor = System.Drawing.Color.Transparent
        Me.NomCLabel.Name = "NomCLabel"
        Me.NomCLabel.TabStop = False
        '
        'nomCComboBox
        '
        resources.ApplyResources(Me.nomCComboBox, "nomCComboBox")
        Me.nomCComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.nomCComboBox.FormattingEnabled = True
        Me.nomCComboBox.Items.AddRange(New Object() {resources.GetString("nomCComboBox.Items"), resources.GetString("nomCComboBox.Items1"), resources.GetString("nomCComboBox.Items2")})
        Me.nomCComboBox.Name = "nomCComboBox"
        '
        'LstPanel
        '
        resources.ApplyResources(Me.LstPanel, "LstPanel")
        Me.LstPanel.BackColor = System.Drawing.Color.Transparent
        Me.LstPanel.Controls.Add(Me.LstLabel)
        Me.LstPanel.Controls.Add(Me.LstNumEdit)
        Me.LstPanel.Name = "LstPanel"
        '
        'LstLabel
        '
        resources.ApplyResources(Me.LstLabel, "LstLabel")
        Me.LstLabel.BackColor = System.Drawing.Color.Transparent
        Me.LstLabel.Name = "LstLabel"
        Me.LstLabel.TabStop = False
        '
        'LstNumEdit
        '
        resources.ApplyResources(Me.LstNumEdit, "LstNumEdit")
        Me.LstNumEdit.Name = "LstNumEdit"
        Me.LstNumEdit.Value = 0R
        Me.LstNumEdit.ValueType = SellaVia.Windows.NumEditNL.EditType.PositiveDouble
        '
        'LkyPanel
        '
        resources.ApplyResources(Me.LkyPanel, "LkyPanel")
        Me.LkyPanel.BackColor = System.Drawing.Color.Transparent
        Me.LkyPanel.Controls.Add(Me.LkyLabel)
        Me.LkyPanel.Controls.Add(Me.LkyNumEdit)
        Me.LkyPanel.Name = "LkyPanel"
        '
        'LkyLabel
        '
        resources.ApplyResources(Me.LkyLabel, "LkyLabel")
        Me.LkyLabel.BackColor = System.Drawing.Color.Transparent
        Me.LkyLabel.Name = "LkyLabel"
        Me.LkyLabel.TabStop = False
        '
        'LkyNumEdit
        '
        resources.ApplyResources(Me.LkyNumEdit, "LkyNumEdit")
        Me.LkyNumEdit.Name = "LkyNumEdit"
        Me.LkyNumEdit.Value = 0R
        Me.LkyNumEdit.ValueType = SellaVia.Windows.NumEditNL.EditType.PositiveDouble
        '
        'LkxPanel
        '
        resources.ApplyResources(Me.LkxPanel, "LkxPanel")
        Me.LkxPanel.BackColor = System.Drawing.Color.Transparent
        Me.LkxPanel.Controls.Add(Me.LkxLabel)
        Me.LkxPanel.Controls.Add(Me.LkxNumEdit)
        Me.LkxPanel.Name = "LkxPanel"
        '
        'LkxLabel
        '
        resources.ApplyResources(Me.LkxLabel, "LkxLabel")
        Me.LkxLabel.BackColor = System.Drawing.Color.Transparent
        Me.LkxLabel.Name = "LkxLabel"
        Me.LkxLabel.TabStop = False
        '
        'LkxNumEdit
        '
        resources.ApplyResources(Me.LkxNumEdit, "LkxNumEdit")
        Me.LkxNumEdit.Name = "LkxNumEdit"
        Me.LkxNumEdit.Value = 0R
        Me.LkxNumEdit.ValueType = SellaVia.Windows.NumEditNL.EditType.PositiveDouble
        '
        'LKPanel
        '
        resources.ApplyResources(Me.LKPanel, "LKPanel")
        Me.LKPanel.BackColor = System.Drawing.Color.Transparent
        Me.LKPanel.Controls.Add(Me.LkLabel)
        Me.LKPanel.Controls.Add(Me.LkNumEdit)
        Me.LKPanel.Name = "LKPanel"
        '
        'LkLabel
        '
        resources.ApplyResources(Me.LkLabel, "LkLabel")
        Me.LkLabel.BackColor = System.Drawing.Color.Transparent
        Me.LkLabel.Name = "LkLabel"
        Me.LkLabel.TabStop = False
        '
        'LkNumEdit
        '
        resources.ApplyResources(Me.LkNumEdit, "LkNumEdit")
        Me.LkNumEdit.Name = "LkNumEdit"
        Me.LkNumEdit.Value = 0R
        Me.LkNumEdit.ValueType = SellaVia.Windows.NumEditNL.EditType.PositiveDouble
        '
        'LPanel
        '
        resources.ApplyResources(Me.LPanel, "LPanel")
        Me.LPanel.AutoControlArrange = True
        Me.LPanel.BackColor = System.Drawing.Color.Transparent
        Me.LPanel.ButtonOffset = 5
        Me.LPanel.Controls.Add(Me.tyNumEdit)
        Me.LPanel.Controls.Add(Me.tyLabel)
        Me.LPanel.Controls.Add(Me.LLabel)
        Me.LPanel.Controls.Add(Me.LNumEdit)
        Me.LPanel.Expandable = True
        Me.LPanel.Expanded = True
        Me.LPanel.Max = 53
        Me.LPanel.Min = 27
        Me.LPanel.Name = "LPanel"
        '
        'tyNumEdit
        '
        resources.ApplyResources(Me.tyNumEdit, "tyNumEdit")
        Me.tyNumEdit.Name = "tyNumEdit"
        Me.tyNumEdit.Value = 0R
        Me.tyNumEdit.ValueType = SellaVia.Windows.NumEditNL.EditType.PositiveDouble
        '
        'tyLabel
        '
        resources.ApplyResources(Me.tyLabel, "tyLabel")
        Me.tyLabel.BackColor = System.Drawing.Color.Transparent
        Me.tyLabel.Name = "tyLabel"
        Me.tyLabel.TabStop = False
        '
        'LLabel
        '
        resources.ApplyResources(Me.LLabel, "LLabel")
        Me.LLabel.BackColor = System.Drawing.Color.Transparent
        Me.LLabel.Name = "LLabel"
        Me.LLabel.TabStop = False
        '
        'LNumEdit
        '
        resources.ApplyResources(Me.LNumEdit, "LNumEdit")
        Me.LNumEdit.Name = "LNumEdit"
        Me.LNumEdit.Value = 0R
        Me.LNumEdit.ValueType = SellaVia.Windows.NumEditNL.EditType.PositiveDouble
        '
        'BPanel
        '
        resources.ApplyResources(Me.BPanel, "BPanel")
        Me.BPanel.AutoControlArrange = True
        Me.BPanel.BackColor = System.Drawing.Color.Transparent
        Me.BPanel.ButtonOffset = 5
        Me.BPanel.Controls.Add(Me.txNumEdit)
        Me.BPanel.Controls.Add(Me.txLabel)
        Me.BPanel.Controls.Add(Me.BLabel)
        Me.BPanel.Controls.Add(Me.BNumEdit)
        Me.BPanel.Expandable = True
        Me.BPanel.Expanded = True
        Me.BPanel.Max = 53
        Me.BPanel.Min = 27
        Me.BPanel.Name = "BPanel"
        '
        'txNumEdit
        '
        resources.ApplyResources(Me.txNumEdit, "txNumEdit")
        Me.txNumEdit.Name = "txNumEdit"
        Me.txNumEdit.Value = 0R
        Me.txNumEdit.ValueType = SellaVia.Windows.NumEditNL.EditType.PositiveDouble
        '
        'txLabel
        '
        resources.ApplyResources(Me.txLabel, "txLabel")
        Me.txLabel.BackColor = System.Drawing.Color.Transparent
        Me.txLabel.Name = "txLabel"
        Me.txLabel.TabStop = False
        '
        'BLabel
        '
        resources.ApplyResources(Me.BLabel, "BLabel")
        Me.BLabel.BackColor = System.Drawing.Color.Transparent
        Me.BLabel.Name = "BLabel"
        Me.BLabel.TabStop = False
        '
        'BNumEdit
        '
        resources.ApplyResources(Me.BNumEdit, "BNumEdit")
        Me.BNumEdit.Name = "BNumEdit"
        Me.BNumEdit.Value = 0R
        Me.BNumEdit.ValueType = SellaVia.Windows.NumEditNL.EditType.PositiveDouble
        '
        'CountPanel
        '
        resources.ApplyResources(Me.CountPanel, "CountPanel")
        Me.CountPanel.BackColor = System.Drawing.Color.Transparent
        Me.CountPanel.Controls.Add(Me.CountLabel)
        Me.CountPanel.Controls.Add(Me.CountNumEdit)
        Me.CountPanel.Name = "CountPanel"
        '
        'CountLabel
        '
        resources.ApplyResources(Me.CountLabel, "CountLabel")
        Me.CountLabel.BackColor = System.Drawing.Color.Transparent
        Me.CountLabel.Name = "CountLabel"
        Me.CountLabel.TabStop = False
        '
        'CountNumEdit
        '
        resources.ApplyResources(Me.CountNumEdit, "CountNumEdit")
        Me.CountNumEdit.Name = "CountNumEdit"
        Me.CountNumEdit.Value = 0R
        Me.CountNumEdit.ValueType = SellaVia.Windows.NumEditNL.EditType.PositiveDouble
        '
        'Line3D1
        '
        resources.ApplyResources(Me.Line3D1, "Line3D1")
        Me.Line3D1.Color1 = System.Drawing.Color.Gray
        Me.Line3D1.Color2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Line3D1.Name = "Line3D1"
        Me.Line3D1.TabStop = False
        '
        'frmGeoSlabInput
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SlabGeoPanel)
        Me.Name = "frmGeoSlabInput"
        Me.SlabGeoPanel.ResumeLayout(False)
        Me.NomCyPanel.ResumeLayout(False)
        Me.NomCyPanel.PerformLayout()
        Me.B12Panel.ResumeLayout(False)
        Me.B12Panel.PerformLayout()
        Me.NomcPanel.ResumeLayout(False)
        Me.NomcPanel.PerformLayout()
        Me.LstPanel.ResumeLayout(False)
        Me.LstPanel.PerformLayout()
        Me.LkyPanel.ResumeLayout(False)
        Me.LkyPanel.PerformLayout()
        Me.LkxPanel.ResumeLayout(False)
        Me.LkxPanel.PerformLayout()
        Me.LKPanel.ResumeLayout(False)
        Me.LKPanel.PerformLayout()
        Me.LPanel.ResumeLayout(False)
        Me.LPanel.PerformLayout()
        Me.BPanel.ResumeLayout(False)
        Me.BPanel.PerformLayout()
        Me.CountPanel.ResumeLayout(False)
        Me.CountPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CountPanel As System.Windows.Forms.Panel
    Friend WithEvents CountLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents CountNumEdit As SellaVia.Windows.NumEditNL
    Friend WithEvents nomCComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SlabGeoPanel As System.Windows.Forms.Panel
    Friend WithEvents LPanel As SellaVia.Windows.ExpandablePanel
    Friend WithEvents LLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents LNumEdit As SellaVia.Windows.NumEditNL
    Friend WithEvents BPanel As SellaVia.Windows.ExpandablePanel
    Friend WithEvents BLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents BNumEdit As SellaVia.Windows.NumEditNL
    Friend WithEvents LstPanel As System.Windows.Forms.Panel
    Friend WithEvents LstLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents LstNumEdit As SellaVia.Windows.NumEditNL
    Friend WithEvents LkyPanel As System.Windows.Forms.Panel
    Friend WithEvents LkyLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents LkyNumEdit As SellaVia.Windows.NumEditNL
    Friend WithEvents LkxPanel As System.Windows.Forms.Panel
    Friend WithEvents LkxLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents LkxNumEdit As SellaVia.Windows.NumEditNL
    Friend WithEvents LKPanel As System.Windows.Forms.Panel
    Friend WithEvents LkLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents LkNumEdit As SellaVia.Windows.NumEditNL
    Friend WithEvents NomcPanel As System.Windows.Forms.Panel
    Friend WithEvents NomCLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents Line3D1 As SellaVia.Windows.Line3D
    Friend WithEvents txLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents txNumEdit As SellaVia.Windows.NumEditNL
    Friend WithEvents tyLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents tyNumEdit As SellaVia.Windows.NumEditNL
    Friend WithEvents B12Panel As System.Windows.Forms.Panel
    Friend WithEvents B12Label As SellaVia.Windows.IndexLabel
    Friend WithEvents B12NumEdit As SellaVia.Windows.NumEditNL
    Friend WithEvents NomCyPanel As System.Windows.Forms.Panel
    Friend WithEvents NomCyLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents nomCyComboBox As System.Windows.Forms.ComboBox

End Class
