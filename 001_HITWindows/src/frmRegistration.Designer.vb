<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRegistration
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents UnLockButton As System.Windows.Forms.Button
    Friend WithEvents RequestKeyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AnswerKeyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ExpirationDateLabel As System.Windows.Forms.Label
    Friend WithEvents RemainingTermLabel As System.Windows.Forms.Label
    Friend WithEvents lblExpiryDate As System.Windows.Forms.Label
    Friend WithEvents lblRemainingTerm As System.Windows.Forms.Label
    Friend WithEvents lblRegKey4 As System.Windows.Forms.Label
    Friend WithEvents lblRegKey5 As System.Windows.Forms.Label

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRegistration))
        Me.lblExpiryDate = New System.Windows.Forms.Label()
        Me.lblRemainingTerm = New System.Windows.Forms.Label()
        Me.RemainingTermLabel = New System.Windows.Forms.Label()
        Me.ExpirationDateLabel = New System.Windows.Forms.Label()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.lblRegKey4 = New System.Windows.Forms.Label()
        Me.RequestKeyTextBox = New System.Windows.Forms.TextBox()
        Me.AnswerKeyTextBox = New System.Windows.Forms.TextBox()
        Me.lblRegKey5 = New System.Windows.Forms.Label()
        Me.UnLockButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblExpiryDate
        '
        resources.ApplyResources(Me.lblExpiryDate, "lblExpiryDate")
        Me.lblExpiryDate.Name = "lblExpiryDate"
        '
        'lblRemainingTerm
        '
        resources.ApplyResources(Me.lblRemainingTerm, "lblRemainingTerm")
        Me.lblRemainingTerm.Name = "lblRemainingTerm"
        '
        'RemainingTermLabel
        '
        resources.ApplyResources(Me.RemainingTermLabel, "RemainingTermLabel")
        Me.RemainingTermLabel.Name = "RemainingTermLabel"
        '
        'ExpirationDateLabel
        '
        resources.ApplyResources(Me.ExpirationDateLabel, "ExpirationDateLabel")
        Me.ExpirationDateLabel.Name = "ExpirationDateLabel"
        '
        'OKButton
        '
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.OKButton, "OKButton")
        Me.OKButton.Name = "OKButton"
        '
        'CancelBtn
        '
        Me.CancelBtn.CausesValidation = False
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.CancelBtn, "CancelBtn")
        Me.CancelBtn.Name = "CancelBtn"
        '
        'lblRegKey4
        '
        resources.ApplyResources(Me.lblRegKey4, "lblRegKey4")
        Me.lblRegKey4.Name = "lblRegKey4"
        '
        'RequestKeyTextBox
        '
        resources.ApplyResources(Me.RequestKeyTextBox, "RequestKeyTextBox")
        Me.RequestKeyTextBox.Name = "RequestKeyTextBox"
        Me.RequestKeyTextBox.ReadOnly = True
        '
        'AnswerKeyTextBox
        '
        resources.ApplyResources(Me.AnswerKeyTextBox, "AnswerKeyTextBox")
        Me.AnswerKeyTextBox.Name = "AnswerKeyTextBox"
        '
        'lblRegKey5
        '
        resources.ApplyResources(Me.lblRegKey5, "lblRegKey5")
        Me.lblRegKey5.Name = "lblRegKey5"
        '
        'UnLockButton
        '
        resources.ApplyResources(Me.UnLockButton, "UnLockButton")
        Me.UnLockButton.Name = "UnLockButton"
        '
        'frmRegistration
        '
        Me.AcceptButton = Me.OKButton
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.UnLockButton)
        Me.Controls.Add(Me.AnswerKeyTextBox)
        Me.Controls.Add(Me.lblRegKey5)
        Me.Controls.Add(Me.RequestKeyTextBox)
        Me.Controls.Add(Me.lblRegKey4)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.RemainingTermLabel)
        Me.Controls.Add(Me.ExpirationDateLabel)
        Me.Controls.Add(Me.lblRemainingTerm)
        Me.Controls.Add(Me.lblExpiryDate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRegistration"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
