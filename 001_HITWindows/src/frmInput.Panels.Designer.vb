Partial Class frmInput
    Inherits System.Windows.Forms.Form

    Friend WithEvents TypeOfSlabLabel As System.Windows.Forms.Label
    Friend WithEvents FireProtectionLabel As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents DesignCodeComboBox As System.Windows.Forms.ImageCombo
    Friend WithEvents CountNumEdit As SellaVia.Windows.NumEditNL
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Line3D2 As SellaVia.Windows.Line3D
    Friend WithEvents PositionLabel As System.Windows.Forms.Label
    Friend WithEvents CountLabel As System.Windows.Forms.Label
    Friend WithEvents PositionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CommentTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Line3D1 As SellaVia.Windows.Line3D
    Friend WithEvents CommentLabel As System.Windows.Forms.Label
    Friend WithEvents GeometryTabPage As System.Windows.Forms.TabPage
    Friend WithEvents Tab2BackgroundPanel As System.Windows.Forms.Panel
    Friend WithEvents GeometryContinueButton As System.Windows.Forms.Button
    Friend WithEvents GeometryBackButton As System.Windows.Forms.Button
    Friend WithEvents GeometryGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents NoseContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents GeoSlabContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents hHitContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents LoadsTabPage As System.Windows.Forms.TabPage
    Friend WithEvents Tab3BackgroundPanel As System.Windows.Forms.Panel
    Friend WithEvents LoadsContinueButton As System.Windows.Forms.Button
    Friend WithEvents LoadsBackButton As System.Windows.Forms.Button
    Friend WithEvents LoadsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents LoadsContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents TabPanel As System.Windows.Forms.Panel
    Friend WithEvents ElementSortingCombobox As System.Windows.Forms.ComboBox
    Friend WithEvents lblSorting As System.Windows.Forms.Label
    Friend WithEvents SortingPanel As System.Windows.Forms.Panel
    Friend WithEvents ElementsSubPanel As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents CustomFitAtLoggiaSidesPanel As System.Windows.Forms.Panel
    Friend WithEvents CustomFitAtLoggiaSidesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Panel2BottomLineContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents MaxUtilizationContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents Statisfy1_3VrdContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents Case3PreselectionContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents CutOptimizingContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents TypeOfSlabContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents FireProtectionContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents ConcreteContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents ConcreteSlabContainerPanel As System.Windows.Forms.Panel
    Private WithEvents mData As SellaVia.Data.StructureData

End Class
