Namespace HIT.Views
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPositions
    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPositions))
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.PositionDataGridView = New System.Windows.Forms.DataGridView()
        Me.PosPosition = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PosType = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.PosEtaM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PosEtaV = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PosCount = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PosWeight = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PosSync = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        CType(Me.PositionDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PositionDataGridView
        '
        Me.PositionDataGridView.AllowUserToAddRows = False
        Me.PositionDataGridView.AllowUserToDeleteRows = False
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.PaleGreen
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PositionDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle5
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PositionDataGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.PositionDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PositionDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PosPosition, Me.PosType, Me.PosEtaM, Me.PosEtaV, Me.PosCount, Me.PosWeight, Me.PosSync})
        resources.ApplyResources(Me.PositionDataGridView, "PositionDataGridView")
        Me.PositionDataGridView.Name = "PositionDataGridView"
        Me.PositionDataGridView.RowHeadersVisible = False
        '
        'PosPosition
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.PosPosition.DefaultCellStyle = DataGridViewCellStyle1
        resources.ApplyResources(Me.PosPosition, "PosPosition")
        Me.PosPosition.Name = "PosPosition"
        Me.PosPosition.ReadOnly = True
        '
        'PosType
        '
        resources.ApplyResources(Me.PosType, "PosType")
        Me.PosType.Name = "PosType"
        Me.PosType.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PosType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'PosEtaM
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle6.Format = "0.0 %"
        Me.PosEtaM.DefaultCellStyle = DataGridViewCellStyle6
        resources.ApplyResources(Me.PosEtaM, "PosEtaM")
        Me.PosEtaM.Name = "PosEtaM"
        Me.PosEtaM.ReadOnly = True
        '
        'PosEtaV
        '
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle11.Format = "0.0 %"
        Me.PosEtaV.DefaultCellStyle = DataGridViewCellStyle11
        resources.ApplyResources(Me.PosEtaV, "PosEtaV")
        Me.PosEtaV.Name = "PosEtaV"
        Me.PosEtaV.ReadOnly = True
        '
        'PosCount
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.PosCount.DefaultCellStyle = DataGridViewCellStyle2
        resources.ApplyResources(Me.PosCount, "PosCount")
        Me.PosCount.Name = "PosCount"
        Me.PosCount.ReadOnly = True
        '
        'PosWeight
        '
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle7.Format = "0.00"
        Me.PosWeight.DefaultCellStyle = DataGridViewCellStyle7
        resources.ApplyResources(Me.PosWeight, "PosWeight")
        Me.PosWeight.Name = "PosWeight"
        Me.PosWeight.ReadOnly = True
        '
        'PosSync
        '
        resources.ApplyResources(Me.PosSync, "PosSync")
        Me.PosSync.Name = "PosSync"
        '
        'frmPositions
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PositionDataGridView)
        Me.Name = "frmPositions"
        CType(Me.PositionDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PositionDataGridView As DataGridView
    Friend WithEvents PosPosition As DataGridViewTextBoxColumn
    Friend WithEvents PosType As DataGridViewComboBoxColumn
    Friend WithEvents PosEtaM As DataGridViewTextBoxColumn
    Friend WithEvents PosEtaV As DataGridViewTextBoxColumn
    Friend WithEvents PosCount As DataGridViewTextBoxColumn
    Friend WithEvents PosWeight As DataGridViewTextBoxColumn
    Friend WithEvents PosSync As DataGridViewCheckBoxColumn
End Class
End Namespace
