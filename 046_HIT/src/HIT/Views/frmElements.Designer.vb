Namespace HIT.Views
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmElements
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmElements))
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ResultDataGridView = New System.Windows.Forms.DataGridView()
        Me.Direction = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LayingSection = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Position = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.HitType = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.etaM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.etaV = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.etaVmax = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Weigth = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.ResultDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ResultDataGridView
        '
        Me.ResultDataGridView.AllowUserToAddRows = False
        Me.ResultDataGridView.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.PaleGreen
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ResultDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ResultDataGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.ResultDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ResultDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Direction, Me.LayingSection, Me.Position, Me.HitType, Me.etaM, Me.etaV, Me.etaVmax, Me.Weigth})
        resources.ApplyResources(Me.ResultDataGridView, "ResultDataGridView")
        Me.ResultDataGridView.Name = "ResultDataGridView"
        Me.ResultDataGridView.RowHeadersVisible = False
        '
        'Direction
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Direction.DefaultCellStyle = DataGridViewCellStyle5
        resources.ApplyResources(Me.Direction, "Direction")
        Me.Direction.Name = "Direction"
        Me.Direction.ReadOnly = True
        '
        'LayingSection
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.LayingSection.DefaultCellStyle = DataGridViewCellStyle3
        resources.ApplyResources(Me.LayingSection, "LayingSection")
        Me.LayingSection.Name = "LayingSection"
        Me.LayingSection.ReadOnly = True
        '
        'Position
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Position.DefaultCellStyle = DataGridViewCellStyle4
        resources.ApplyResources(Me.Position, "Position")
        Me.Position.Name = "Position"
        Me.Position.ReadOnly = True
        '
        'HitType
        '
        resources.ApplyResources(Me.HitType, "HitType")
        Me.HitType.Name = "HitType"
        Me.HitType.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.HitType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'etaM
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle6.Format = "0.0 %"
        Me.etaM.DefaultCellStyle = DataGridViewCellStyle6
        resources.ApplyResources(Me.etaM, "etaM")
        Me.etaM.Name = "etaM"
        Me.etaM.ReadOnly = True
        '
        'etaV
        '
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle7.Format = "0.0 %"
        Me.etaV.DefaultCellStyle = DataGridViewCellStyle7
        resources.ApplyResources(Me.etaV, "etaV")
        Me.etaV.Name = "etaV"
        Me.etaV.ReadOnly = True
        '
        'etaVmax
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle8.Format = "0.0 %"
        Me.etaVmax.DefaultCellStyle = DataGridViewCellStyle8
        resources.ApplyResources(Me.etaVmax, "etaVmax")
        Me.etaVmax.Name = "etaVmax"
        Me.etaVmax.ReadOnly = True
        '
        'Weigth
        '
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle9.Format = "0.00"
        Me.Weigth.DefaultCellStyle = DataGridViewCellStyle9
        resources.ApplyResources(Me.Weigth, "Weigth")
        Me.Weigth.Name = "Weigth"
        Me.Weigth.ReadOnly = True
        '
        'frmElements
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ResultDataGridView)
        Me.Name = "frmElements"
        CType(Me.ResultDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ResultDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents Direction As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LayingSection As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Position As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents HitType As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents etaM As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents etaV As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents etaVmax As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Weigth As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
