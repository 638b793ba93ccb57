<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSplashScreen
    Inherits System.Windows.Forms.Form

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSplashScreen))
        Me.StartButton = New System.Windows.Forms.Button()
        Me.Logo = New System.Windows.Forms.PictureBox()
        Me.LanguageImageComboBox = New System.Windows.Forms.ImageCombo()
        Me.RegistrationPanel = New System.Windows.Forms.Panel()
        Me.lblInfoExpiryDate = New System.Windows.Forms.Label()
        Me.PictureBoxCE = New System.Windows.Forms.PictureBox()
        Me.PictureBoxEU = New System.Windows.Forms.PictureBox()
        Me.PictureBoxICC = New System.Windows.Forms.PictureBox()
        CType(Me.Logo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxCE, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxEU, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxICC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StartButton
        '
        resources.ApplyResources(Me.StartButton, "StartButton")
        Me.StartButton.Name = "StartButton"
        Me.StartButton.UseVisualStyleBackColor = True
        '
        'Logo
        '
        Me.Logo.BackColor = System.Drawing.Color.Transparent
        Me.Logo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Logo.Cursor = System.Windows.Forms.Cursors.Hand
        resources.ApplyResources(Me.Logo, "Logo")
        Me.Logo.Name = "Logo"
        Me.Logo.TabStop = False
        '
        'LanguageImageComboBox
        '
        Me.LanguageImageComboBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.LanguageImageComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.LanguageImageComboBox, "LanguageImageComboBox")
        Me.LanguageImageComboBox.Name = "LanguageImageComboBox"
        '
        'RegistrationPanel
        '
        resources.ApplyResources(Me.RegistrationPanel, "RegistrationPanel")
        Me.RegistrationPanel.Name = "RegistrationPanel"
        '
        'lblInfoExpiryDate
        '
        Me.lblInfoExpiryDate.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInfoExpiryDate.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblInfoExpiryDate, "lblInfoExpiryDate")
        Me.lblInfoExpiryDate.Name = "lblInfoExpiryDate"
        '
        'PictureBoxCE
        '
        Me.PictureBoxCE.BackColor = System.Drawing.Color.Transparent
        Me.PictureBoxCE.Image = My.Resources.HIT_CE
        resources.ApplyResources(Me.PictureBoxCE, "PictureBoxCE")
        Me.PictureBoxCE.Name = "PictureBoxCE"
        Me.PictureBoxCE.TabStop = False
        '
        'PictureBoxEU
        '
        Me.PictureBoxEU.BackColor = System.Drawing.Color.Transparent
        Me.PictureBoxEU.Image = My.Resources.HIT_Europa
        resources.ApplyResources(Me.PictureBoxEU, "PictureBoxEU")
        Me.PictureBoxEU.Name = "PictureBoxEU"
        Me.PictureBoxEU.TabStop = False
        '
        'PictureBoxICC
        '
        Me.PictureBoxICC.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.PictureBoxICC, "PictureBoxICC")
        Me.PictureBoxICC.Name = "PictureBoxICC"
        Me.PictureBoxICC.TabStop = False
        '
        'frmSplashScreen
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = My.Resources.HIT_Spashscreen
        Me.Controls.Add(Me.PictureBoxICC)
        Me.Controls.Add(Me.PictureBoxCE)
        Me.Controls.Add(Me.lblInfoExpiryDate)
        Me.Controls.Add(Me.RegistrationPanel)
        Me.Controls.Add(Me.StartButton)
        Me.Controls.Add(Me.Logo)
        Me.Controls.Add(Me.LanguageImageComboBox)
        Me.Controls.Add(Me.PictureBoxEU)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSplashScreen"
        CType(Me.Logo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxCE, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxEU, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxICC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents StartButton As System.Windows.Forms.Button
    Friend WithEvents Logo As System.Windows.Forms.PictureBox
    Friend WithEvents LanguageImageComboBox As System.Windows.Forms.ImageCombo
    Friend WithEvents RegistrationPanel As System.Windows.Forms.Panel
    Friend WithEvents lblInfoExpiryDate As System.Windows.Forms.Label
    Friend WithEvents PictureBoxCE As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxEU As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxICC As System.Windows.Forms.PictureBox
End Class
