Namespace HIT.Views
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmResults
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
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich. Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle22 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmResults))
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle24 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle25 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle26 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle27 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle28 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle30 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle29 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ResultDataGridView = New System.Windows.Forms.DataGridView()
        Me.Direction = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LayingSection = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Position = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.HitType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.etaM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.etaV = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.etaVmax = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.HitCount = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Weigth = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.ResultDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ResultDataGridView
        '
        Me.ResultDataGridView.AllowUserToAddRows = False
        Me.ResultDataGridView.AllowUserToDeleteRows = False
        DataGridViewCellStyle21.BackColor = System.Drawing.Color.PaleGreen
        DataGridViewCellStyle21.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ResultDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle21
        DataGridViewCellStyle22.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle22.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle22.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle22.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle22.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle22.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle22.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ResultDataGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle22
        Me.ResultDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ResultDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Direction, Me.LayingSection, Me.Position, Me.HitType, Me.etaM, Me.etaV, Me.etaVmax, Me.HitCount, Me.Weigth})
        resources.ApplyResources(Me.ResultDataGridView, "ResultDataGridView")
        Me.ResultDataGridView.Name = "ResultDataGridView"
        Me.ResultDataGridView.ReadOnly = True
        Me.ResultDataGridView.RowHeadersVisible = False
        '
        'Direction
        '
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Direction.DefaultCellStyle = DataGridViewCellStyle9
        resources.ApplyResources(Me.Direction, "Direction")
        Me.Direction.Name = "Direction"
        Me.Direction.ReadOnly = True
        '
        'LayingSection
        '
        DataGridViewCellStyle24.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.LayingSection.DefaultCellStyle = DataGridViewCellStyle24
        resources.ApplyResources(Me.LayingSection, "LayingSection")
        Me.LayingSection.Name = "LayingSection"
        Me.LayingSection.ReadOnly = True
        '
        'Position
        '
        DataGridViewCellStyle25.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Position.DefaultCellStyle = DataGridViewCellStyle25
        resources.ApplyResources(Me.Position, "Position")
        Me.Position.Name = "Position"
        Me.Position.ReadOnly = True
        '
        'HitType
        '
        resources.ApplyResources(Me.HitType, "HitType")
        Me.HitType.Name = "HitType"
        Me.HitType.ReadOnly = True
        '
        'etaM
        '
        DataGridViewCellStyle26.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle26.Format = "0.0 %"
        Me.etaM.DefaultCellStyle = DataGridViewCellStyle26
        resources.ApplyResources(Me.etaM, "etaM")
        Me.etaM.Name = "etaM"
        Me.etaM.ReadOnly = True
        '
        'etaV
        '
        DataGridViewCellStyle27.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle27.Format = "0.0 %"
        Me.etaV.DefaultCellStyle = DataGridViewCellStyle27
        resources.ApplyResources(Me.etaV, "etaV")
        Me.etaV.Name = "etaV"
        Me.etaV.ReadOnly = True
        '
        'etaVmax
        '
        DataGridViewCellStyle28.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle28.Format = "0.0 %"
        Me.etaVmax.DefaultCellStyle = DataGridViewCellStyle28
        resources.ApplyResources(Me.etaVmax, "etaVmax")
        Me.etaVmax.Name = "etaVmax"
        Me.etaVmax.ReadOnly = True
        '
        'HitCount
        '
        DataGridViewCellStyle30.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.HitCount.DefaultCellStyle = DataGridViewCellStyle30
        resources.ApplyResources(Me.HitCount, "HitCount")
        Me.HitCount.Name = "HitCount"
        Me.HitCount.ReadOnly = True
        '
        'Weigth
        '
        DataGridViewCellStyle29.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle29.Format = "0.00"
        Me.Weigth.DefaultCellStyle = DataGridViewCellStyle29
        resources.ApplyResources(Me.Weigth, "Weigth")
        Me.Weigth.Name = "Weigth"
        Me.Weigth.ReadOnly = True
        '
        'frmResults
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ResultDataGridView)
        Me.Name = "frmResults"
        CType(Me.ResultDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ResultDataGridView As DataGridView
    Friend WithEvents Direction As DataGridViewTextBoxColumn
    Friend WithEvents LayingSection As DataGridViewTextBoxColumn
    Friend WithEvents Position As DataGridViewTextBoxColumn
    Friend WithEvents HitType As DataGridViewTextBoxColumn
    Friend WithEvents etaM As DataGridViewTextBoxColumn
    Friend WithEvents etaV As DataGridViewTextBoxColumn
    Friend WithEvents etaVmax As DataGridViewTextBoxColumn
    Friend WithEvents HitCount As DataGridViewTextBoxColumn
    Friend WithEvents Weigth As DataGridViewTextBoxColumn
End Class
End Namespace
