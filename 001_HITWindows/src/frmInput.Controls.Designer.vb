Partial Class frmInput
    Inherits System.Windows.Forms.Form

#Region "Windows-Designer"

    Friend WithEvents ReceivePositionButton As System.Windows.Forms.Button
    Friend WithEvents DesignCodeImageList As System.Windows.Forms.ImageList
    Friend WithEvents ButtonImageList As System.Windows.Forms.ImageList
    Friend WithEvents CalculationButton As System.Windows.Forms.Button
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents CommonTabPage As System.Windows.Forms.TabPage
    Friend WithEvents Tab1BackgroundPanel As System.Windows.Forms.Panel
    Friend WithEvents CommonContinueButton As System.Windows.Forms.Button
    Friend WithEvents GeneralGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ElementsPanel As System.Windows.Forms.Panel
    Friend WithEvents lbNonContinuousBearing As System.Windows.Forms.Label
    Friend WithEvents pbCornerElements As System.Windows.Forms.PictureBox
    Friend WithEvents chkbxUseEdgeInfills As System.Windows.Forms.CheckBox
    Friend WithEvents chkbxArrangeInfills As System.Windows.Forms.CheckBox
    Friend WithEvents ElementsEndlessRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ElemensCustomFitRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Line3D5 As SellaVia.Windows.Line3D
    Friend WithEvents ElementsInfillsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Elements25cmCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Elements50cmCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Elements100cmCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SpringConstantPanel As System.Windows.Forms.Panel
    Friend WithEvents Line3D4 As SellaVia.Windows.Line3D
    Friend WithEvents InfiniteButton As System.Windows.Forms.Button
    Friend WithEvents SpringConstantWizardButton As System.Windows.Forms.Button
    Friend WithEvents CmNumEditNL As SellaVia.Windows.NumEditNL
    Friend WithEvents CmIndexLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents CvzIndexLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents CvzNumEditNL As SellaVia.Windows.NumEditNL
    Friend WithEvents SpringConstantLabel As System.Windows.Forms.Label
    Friend WithEvents SpringConstantFreeRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SpringConstantDefaultRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents MaxUtilizationIndexLabelNumEditNL As SellaVia.Windows.NumEditNL
    Friend WithEvents MaxUtilizationIndexLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents cbx_statisfy1_3Vrd As _1_3_VRd_Control
    Friend WithEvents ConcreteSlabComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ConcreteSlabLabel As SellaVia.Windows.IndexLabel
    Friend WithEvents Case3PreselectionLabel As System.Windows.Forms.Label
    Friend WithEvents Case3PreselectionComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Line3D3 As SellaVia.Windows.Line3D
    Friend WithEvents CutOptimizingLabel As System.Windows.Forms.Label
    Friend WithEvents CutOptimizingComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents TypeOfSlabComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FireProtectionComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ConcreteComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ConcreteLabel As SellaVia.Windows.IndexLabel
#End Region
End Class
