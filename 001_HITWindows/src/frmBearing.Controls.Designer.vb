Partial Class frmBearing
    Inherits HIT.Windows.frmViewBase
    Implements SellaVia.Common.IView

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents BearingTabPage As System.Windows.Forms.TabPage
    Friend WithEvents BearingPanel As System.Windows.Forms.Panel
    Friend WithEvents BearingPieceTypeComboBox As System.Windows.Forms.ImageCombo
    Friend WithEvents BearingGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents BearingContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents SupportTypeImageCombo As System.Windows.Forms.ImageCombo
    Friend WithEvents BearingPieceTypeImageList As System.Windows.Forms.ImageList
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents XBearingPanel As System.Windows.Forms.Panel
    Friend WithEvents XBearingDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents XWizButton As System.Windows.Forms.Button
    Friend WithEvents ButtonImageList As System.Windows.Forms.ImageList
    Friend WithEvents XDelButton As System.Windows.Forms.Button
    Friend WithEvents XAddButton As System.Windows.Forms.Button
    Private WithEvents SupportTypeImageList As System.Windows.Forms.ImageList
    Friend WithEvents Line3D2 As SellaVia.Windows.Line3D
    Friend WithEvents YBearingPanel As System.Windows.Forms.Panel
    Friend WithEvents Line3D3 As SellaVia.Windows.Line3D
    Friend WithEvents YAddButton As System.Windows.Forms.Button
    Friend WithEvents YDelButton As System.Windows.Forms.Button
    Friend WithEvents YWizButton As System.Windows.Forms.Button
    Friend WithEvents YBearingDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ExtraPanel As System.Windows.Forms.Panel
    Friend WithEvents ExtraCase4Panel As System.Windows.Forms.Panel
    Friend WithEvents CornerPointSupportCase4CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ExtraCase5Panel As System.Windows.Forms.Panel
    Friend WithEvents CornerPointSupportCase5CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents RightPointSupportCase5CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents LeftPointSupportCase5CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ExtraCase6Panel As System.Windows.Forms.Panel
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents LineSupportCase6RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents PointSupportCase6RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents BearingContinueButton As System.Windows.Forms.Button
    Friend WithEvents BearingBackButton As System.Windows.Forms.Button
    Friend WithEvents Line3D4 As SellaVia.Windows.Line3D
    Friend WithEvents Line3D5 As SellaVia.Windows.Line3D
    Friend WithEvents Line3D6 As SellaVia.Windows.Line3D
    Friend WithEvents cbxBearingSideLength As System.Windows.Forms.ComboBox
    Friend WithEvents ExtraCase3Panel As System.Windows.Forms.Panel
    Friend WithEvents Line3D7 As SellaVia.Windows.Line3D
    Friend WithEvents lblBearingSideLength As SellaVia.Windows.IndexLabel
    Friend WithEvents pnlNotchInput As System.Windows.Forms.Panel
    Friend WithEvents lblNotchEnd As SellaVia.Windows.IndexLabel
    Friend WithEvents lblNotchStart As SellaVia.Windows.IndexLabel
End Class
