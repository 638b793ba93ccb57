<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmPartListTables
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPartListTables))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.PositionDataGridView = New System.Windows.Forms.DataGridView()
        Me.NoDataGridViewTextBoxColumn = New Global.System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PositionDataGridViewTextBoxColumn = New Global.System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DescriptionDataGridViewTextBoxColumn = New Global.System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StockNoDataGridViewTextBoxColumn = New Global.System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NumberOfBalconiesDataGridViewTextBoxColumn = New Global.System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NumberOfPositionDataGridViewTextBoxColumn = New Global.System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.IPartsListSinglePositionsBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PositionsHeaderLabel = New System.Windows.Forms.Label()
        Me.SumDataGridView = New System.Windows.Forms.DataGridView()
        Me.NoDataGridViewTextBoxColumn1 = New Global.System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DescriptionDataGridViewTextBoxColumn1 = New Global.System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StockNoDataGridViewTextBoxColumn1 = New Global.System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.QuantitySumDataGridViewTextBoxColumn = New Global.System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.IPartsListSumOfPositionsBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.SumHeaderLabel = New System.Windows.Forms.Label()
        Me.PrintSideNotationPanel = New System.Windows.Forms.Panel()
        Me.LanguageImageComboBox = New System.Windows.Forms.ImageCombo()
        Me.SideEnabledCheckBox = New Global.System.Windows.Forms.CheckBox()
        Me.IndexTextBox = New Global.System.Windows.Forms.TextBox()
        Me.SideNumericUpDown = New Global.System.Windows.Forms.NumericUpDown()
        Me.ChapterTextBox = New Global.System.Windows.Forms.TextBox()
        Me.IndexLabel = New Global.System.Windows.Forms.Label()
        Me.SideLabel = New Global.System.Windows.Forms.Label()
        Me.ChapterLabel = New Global.System.Windows.Forms.Label()
        Me.AddressLabel = New Global.System.Windows.Forms.Label()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.PositionDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IPartsListSinglePositionsBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.SumDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IPartsListSumOfPositionsBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.PrintSideNotationPanel.SuspendLayout()
        CType(Me.SideNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.PositionDataGridView)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SumDataGridView)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel2)
        '
        'PositionDataGridView
        '
        Me.PositionDataGridView.AllowUserToAddRows = False
        Me.PositionDataGridView.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.LemonChiffon
        Me.PositionDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.PositionDataGridView.AutoGenerateColumns = False
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PositionDataGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.PositionDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PositionDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NoDataGridViewTextBoxColumn, Me.PositionDataGridViewTextBoxColumn, Me.DescriptionDataGridViewTextBoxColumn, Me.StockNoDataGridViewTextBoxColumn, Me.NumberOfBalconiesDataGridViewTextBoxColumn, Me.NumberOfPositionDataGridViewTextBoxColumn})
        Me.PositionDataGridView.DataSource = Me.IPartsListSinglePositionsBindingSource
        resources.ApplyResources(Me.PositionDataGridView, "PositionDataGridView")
        Me.PositionDataGridView.Name = "PositionDataGridView"
        Me.PositionDataGridView.ReadOnly = True
        Me.PositionDataGridView.RowHeadersVisible = False
        '
        'NoDataGridViewTextBoxColumn
        '
        Me.NoDataGridViewTextBoxColumn.DataPropertyName = "No"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.NoDataGridViewTextBoxColumn.DefaultCellStyle = DataGridViewCellStyle3
        resources.ApplyResources(Me.NoDataGridViewTextBoxColumn, "NoDataGridViewTextBoxColumn")
        Me.NoDataGridViewTextBoxColumn.Name = "NoDataGridViewTextBoxColumn"
        Me.NoDataGridViewTextBoxColumn.ReadOnly = True
        '
        'PositionDataGridViewTextBoxColumn
        '
        Me.PositionDataGridViewTextBoxColumn.DataPropertyName = "Position"
        resources.ApplyResources(Me.PositionDataGridViewTextBoxColumn, "PositionDataGridViewTextBoxColumn")
        Me.PositionDataGridViewTextBoxColumn.Name = "PositionDataGridViewTextBoxColumn"
        Me.PositionDataGridViewTextBoxColumn.ReadOnly = True
        '
        'DescriptionDataGridViewTextBoxColumn
        '
        Me.DescriptionDataGridViewTextBoxColumn.DataPropertyName = "Description"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.DescriptionDataGridViewTextBoxColumn.DefaultCellStyle = DataGridViewCellStyle4
        resources.ApplyResources(Me.DescriptionDataGridViewTextBoxColumn, "DescriptionDataGridViewTextBoxColumn")
        Me.DescriptionDataGridViewTextBoxColumn.Name = "DescriptionDataGridViewTextBoxColumn"
        Me.DescriptionDataGridViewTextBoxColumn.ReadOnly = True
        '
        'StockNoDataGridViewTextBoxColumn
        '
        Me.StockNoDataGridViewTextBoxColumn.DataPropertyName = "StockNo"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.StockNoDataGridViewTextBoxColumn.DefaultCellStyle = DataGridViewCellStyle5
        resources.ApplyResources(Me.StockNoDataGridViewTextBoxColumn, "StockNoDataGridViewTextBoxColumn")
        Me.StockNoDataGridViewTextBoxColumn.Name = "StockNoDataGridViewTextBoxColumn"
        Me.StockNoDataGridViewTextBoxColumn.ReadOnly = True
        '
        'NumberOfBalconiesDataGridViewTextBoxColumn
        '
        Me.NumberOfBalconiesDataGridViewTextBoxColumn.DataPropertyName = "NumberOfBalconies"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.NumberOfBalconiesDataGridViewTextBoxColumn.DefaultCellStyle = DataGridViewCellStyle6
        resources.ApplyResources(Me.NumberOfBalconiesDataGridViewTextBoxColumn, "NumberOfBalconiesDataGridViewTextBoxColumn")
        Me.NumberOfBalconiesDataGridViewTextBoxColumn.Name = "NumberOfBalconiesDataGridViewTextBoxColumn"
        Me.NumberOfBalconiesDataGridViewTextBoxColumn.ReadOnly = True
        '
        'NumberOfPositionDataGridViewTextBoxColumn
        '
        Me.NumberOfPositionDataGridViewTextBoxColumn.DataPropertyName = "NumberOfPosition"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.NumberOfPositionDataGridViewTextBoxColumn.DefaultCellStyle = DataGridViewCellStyle7
        resources.ApplyResources(Me.NumberOfPositionDataGridViewTextBoxColumn, "NumberOfPositionDataGridViewTextBoxColumn")
        Me.NumberOfPositionDataGridViewTextBoxColumn.Name = "NumberOfPositionDataGridViewTextBoxColumn"
        Me.NumberOfPositionDataGridViewTextBoxColumn.ReadOnly = True
        '
        'IPartsListSinglePositionsBindingSource
        '
        Me.IPartsListSinglePositionsBindingSource.DataSource = GetType(Global.HIT.Contract.IPartsListSinglePositions)
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.PositionsHeaderLabel)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'PositionsHeaderLabel
        '
        resources.ApplyResources(Me.PositionsHeaderLabel, "PositionsHeaderLabel")
        Me.PositionsHeaderLabel.ForeColor = System.Drawing.Color.White
        Me.PositionsHeaderLabel.Name = "PositionsHeaderLabel"
        '
        'SumDataGridView
        '
        DataGridViewCellStyle8.BackColor = System.Drawing.Color.LemonChiffon
        Me.SumDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle8
        Me.SumDataGridView.AutoGenerateColumns = False
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SumDataGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.SumDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SumDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NoDataGridViewTextBoxColumn1, Me.DescriptionDataGridViewTextBoxColumn1, Me.StockNoDataGridViewTextBoxColumn1, Me.QuantitySumDataGridViewTextBoxColumn})
        Me.SumDataGridView.DataSource = Me.IPartsListSumOfPositionsBindingSource
        resources.ApplyResources(Me.SumDataGridView, "SumDataGridView")
        Me.SumDataGridView.Name = "SumDataGridView"
        Me.SumDataGridView.RowHeadersVisible = False
        '
        'NoDataGridViewTextBoxColumn1
        '
        Me.NoDataGridViewTextBoxColumn1.DataPropertyName = "No"
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.NoDataGridViewTextBoxColumn1.DefaultCellStyle = DataGridViewCellStyle10
        resources.ApplyResources(Me.NoDataGridViewTextBoxColumn1, "NoDataGridViewTextBoxColumn1")
        Me.NoDataGridViewTextBoxColumn1.Name = "NoDataGridViewTextBoxColumn1"
        Me.NoDataGridViewTextBoxColumn1.ReadOnly = True
        '
        'DescriptionDataGridViewTextBoxColumn1
        '
        Me.DescriptionDataGridViewTextBoxColumn1.DataPropertyName = "Description"
        resources.ApplyResources(Me.DescriptionDataGridViewTextBoxColumn1, "DescriptionDataGridViewTextBoxColumn1")
        Me.DescriptionDataGridViewTextBoxColumn1.Name = "DescriptionDataGridViewTextBoxColumn1"
        Me.DescriptionDataGridViewTextBoxColumn1.ReadOnly = True
        '
        'StockNoDataGridViewTextBoxColumn1
        '
        Me.StockNoDataGridViewTextBoxColumn1.DataPropertyName = "StockNo"
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.StockNoDataGridViewTextBoxColumn1.DefaultCellStyle = DataGridViewCellStyle11
        resources.ApplyResources(Me.StockNoDataGridViewTextBoxColumn1, "StockNoDataGridViewTextBoxColumn1")
        Me.StockNoDataGridViewTextBoxColumn1.Name = "StockNoDataGridViewTextBoxColumn1"
        Me.StockNoDataGridViewTextBoxColumn1.ReadOnly = True
        '
        'QuantitySumDataGridViewTextBoxColumn
        '
        Me.QuantitySumDataGridViewTextBoxColumn.DataPropertyName = "QuantitySum"
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.QuantitySumDataGridViewTextBoxColumn.DefaultCellStyle = DataGridViewCellStyle12
        resources.ApplyResources(Me.QuantitySumDataGridViewTextBoxColumn, "QuantitySumDataGridViewTextBoxColumn")
        Me.QuantitySumDataGridViewTextBoxColumn.Name = "QuantitySumDataGridViewTextBoxColumn"
        Me.QuantitySumDataGridViewTextBoxColumn.ReadOnly = True
        '
        'IPartsListSumOfPositionsBindingSource
        '
        Me.IPartsListSumOfPositionsBindingSource.DataSource = GetType(Global.HIT.Contract.IPartsListSumOfPositions)
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.SumHeaderLabel)
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'SumHeaderLabel
        '
        resources.ApplyResources(Me.SumHeaderLabel, "SumHeaderLabel")
        Me.SumHeaderLabel.ForeColor = System.Drawing.Color.White
        Me.SumHeaderLabel.Name = "SumHeaderLabel"
        '
        'PrintSideNotationPanel
        '
        Me.PrintSideNotationPanel.Controls.Add(Me.AddressLabel)
        Me.PrintSideNotationPanel.Controls.Add(Me.LanguageImageComboBox)
        Me.PrintSideNotationPanel.Controls.Add(Me.SideEnabledCheckBox)
        Me.PrintSideNotationPanel.Controls.Add(Me.IndexTextBox)
        Me.PrintSideNotationPanel.Controls.Add(Me.SideNumericUpDown)
        Me.PrintSideNotationPanel.Controls.Add(Me.ChapterTextBox)
        Me.PrintSideNotationPanel.Controls.Add(Me.IndexLabel)
        Me.PrintSideNotationPanel.Controls.Add(Me.SideLabel)
        Me.PrintSideNotationPanel.Controls.Add(Me.ChapterLabel)
        resources.ApplyResources(Me.PrintSideNotationPanel, "PrintSideNotationPanel")
        Me.PrintSideNotationPanel.Name = "PrintSideNotationPanel"
        '
        'LanguageImageComboBox
        '
        Me.LanguageImageComboBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.LanguageImageComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.LanguageImageComboBox, "LanguageImageComboBox")
        Me.LanguageImageComboBox.Name = "LanguageImageComboBox"
        '
        'SideEnabledCheckBox
        '
        resources.ApplyResources(Me.SideEnabledCheckBox, "SideEnabledCheckBox")
        Me.SideEnabledCheckBox.Name = "SideEnabledCheckBox"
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
        'AddressLabel
        '
        resources.ApplyResources(Me.AddressLabel, "AddressLabel")
        Me.AddressLabel.Name = "AddressLabel"
        '
        'frmPartListTables
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.PrintSideNotationPanel)
        Me.Name = "frmPartListTables"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.PositionDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IPartsListSinglePositionsBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.SumDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IPartsListSumOfPositionsBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.PrintSideNotationPanel.ResumeLayout(False)
        Me.PrintSideNotationPanel.PerformLayout()
        CType(Me.SideNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents IPartsListSinglePositionsBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents IPartsListSumOfPositionsBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents PositionDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Protected WithEvents PositionsHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents SumDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Protected WithEvents SumHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents NoDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PositionDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DescriptionDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents StockNoDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NumberOfBalconiesDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NumberOfPositionDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NoDataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DescriptionDataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents StockNoDataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents QuantitySumDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrintSideNotationPanel As System.Windows.Forms.Panel
    Friend WithEvents SideEnabledCheckBox As Global.System.Windows.Forms.CheckBox
    Friend WithEvents IndexTextBox As Global.System.Windows.Forms.TextBox
    Friend WithEvents SideNumericUpDown As Global.System.Windows.Forms.NumericUpDown
    Friend WithEvents ChapterTextBox As Global.System.Windows.Forms.TextBox
    Friend WithEvents IndexLabel As Global.System.Windows.Forms.Label
    Friend WithEvents SideLabel As Global.System.Windows.Forms.Label
    Friend WithEvents ChapterLabel As Global.System.Windows.Forms.Label
    Friend WithEvents LanguageImageComboBox As System.Windows.Forms.ImageCombo
    Friend WithEvents AddressLabel As Global.System.Windows.Forms.Label
End Class
