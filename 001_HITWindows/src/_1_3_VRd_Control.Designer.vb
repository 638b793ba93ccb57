<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class _1_3_VRd_Control
    Inherits System.Windows.Forms.UserControl

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(_1_3_VRd_Control))
        Me.lbl_statisfy1_3Vrd = New SellaVia.Windows.IndexLabel()
        Me.lbl_statisfy1_3Vrd_Right = New System.Windows.Forms.Label()
        Me.lbl_statisfy1_3Vrd_Left = New System.Windows.Forms.Label()
        Me.cbx_statisfy1_3Vrd = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'lbl_statisfy1_3Vrd
        '
        resources.ApplyResources(Me.lbl_statisfy1_3Vrd, "lbl_statisfy1_3Vrd")
        Me.lbl_statisfy1_3Vrd.BackColor = System.Drawing.Color.Transparent
        Me.lbl_statisfy1_3Vrd.Name = "lbl_statisfy1_3Vrd"
        Me.lbl_statisfy1_3Vrd.TabStop = False
        '
        'lbl_statisfy1_3Vrd_Right
        '
        resources.ApplyResources(Me.lbl_statisfy1_3Vrd_Right, "lbl_statisfy1_3Vrd_Right")
        Me.lbl_statisfy1_3Vrd_Right.Name = "lbl_statisfy1_3Vrd_Right"
        '
        'lbl_statisfy1_3Vrd_Left
        '
        resources.ApplyResources(Me.lbl_statisfy1_3Vrd_Left, "lbl_statisfy1_3Vrd_Left")
        Me.lbl_statisfy1_3Vrd_Left.Name = "lbl_statisfy1_3Vrd_Left"
        '
        'cbx_statisfy1_3Vrd
        '
        resources.ApplyResources(Me.cbx_statisfy1_3Vrd, "cbx_statisfy1_3Vrd")
        Me.cbx_statisfy1_3Vrd.Name = "cbx_statisfy1_3Vrd"
        Me.cbx_statisfy1_3Vrd.UseVisualStyleBackColor = True
        '
        '_1_3_VRd_Control
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lbl_statisfy1_3Vrd)
        Me.Controls.Add(Me.lbl_statisfy1_3Vrd_Right)
        Me.Controls.Add(Me.lbl_statisfy1_3Vrd_Left)
        Me.Controls.Add(Me.cbx_statisfy1_3Vrd)
        Me.Name = "_1_3_VRd_Control"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbl_statisfy1_3Vrd As SellaVia.Windows.IndexLabel
    Friend WithEvents lbl_statisfy1_3Vrd_Right As System.Windows.Forms.Label
    Friend WithEvents lbl_statisfy1_3Vrd_Left As System.Windows.Forms.Label
    Friend WithEvents cbx_statisfy1_3Vrd As System.Windows.Forms.CheckBox

End Class
