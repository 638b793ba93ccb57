' About dialog that shows the product name, the entry assembly's version and the runtime version
' when it loads. Two link label pairs open a web address or start an email using the label's own
' text, and buttons open the linked-assemblies dialog and a log viewer. Escape and OK both close
' the form.
Imports System.Reflection
Imports System.ComponentModel
Imports SellaVia

Public Class frmAbout
  Private Key_ShiftAlt_Press As Boolean = False

  Public Sub New()

    ' Dieser Aufruf ist für den Designer erforderlich.
    InitializeComponent()

    ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    SetLanguage()
  End Sub

  Private Sub SetLanguage()
  End Sub

  Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Me.lbl_Version.Text = HITGlobal.ProductName
    Me.ReleaseLabel.Text = String.Format("Release {0} - 02.02.2022", System.Reflection.Assembly.GetEntryAssembly().GetName().Version.ToString)
    ' Environment.Version is the common language runtime version, e.g. 4.0.30319.42000, not the
    ' framework product number.
    Me.FrameworkVersionLabel.Text = String.Format(".NET Framework {0}", Environment.Version.ToString)
  End Sub

  Private Sub Btn_Ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Ok.Click
    Me.Close()
  End Sub

  ''' <summary>
  ''' Each label pair shares this handler, and the clicked label's Text is passed on, so that text
  ''' must be the address itself.
  ''' </summary>
  Private Sub LinkLabel_Web_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel_Web.LinkClicked, AsLinkLabel_Web.LinkClicked
    System.Diagnostics.Process.Start(CType(sender, LinkLabel).Text)
  End Sub

  Private Sub LinkLabel_Mail_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel_Mail.LinkClicked, AsLinkLabel_Mail.LinkClicked
    EMail.Start(CType(sender, LinkLabel).Text)
  End Sub

  Private Sub BtnInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnInfo.Click
    ' Using disposes the dialog after ShowDialog returns, because a modally shown form is only
    ' hidden when it closes.
    Using frm As New frmLinkedAssemblies
      Call frm.ShowDialog
    End Using
  End Sub

  Private Sub frmAbout_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    If e.KeyCode = Keys.Escape Then
      Me.Close()
    End If
  End Sub

  Private Sub frmAbout_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
    Key_ShiftAlt_Press = False
  End Sub

  Private Sub BtnLog_Click(sender As Object, e As EventArgs) Handles BtnLog.Click
    ' The log file sits in a Log folder under the application's startup path, and Dispose runs as
    ' soon as Display returns.
    With New SellaVia.frmLog
      Call .Display(System.Windows.Forms.Application.StartupPath & "\Log\Log-HIT.rtf")
      Call .Dispose()
    End With
  End Sub

  Private Sub PictureBox2_DoubleClick(sender As Object, e As EventArgs) Handles PictureBox2.DoubleClick
  End Sub

  Private Sub Plus_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
  End Sub

  Private Sub frmAbout_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
  End Sub
End Class
