' Shows the software registration state and lets the user unlock it with an answer key. On load
' the current answer key is kept as a snapshot before the request key, expiration date and
' remaining term are displayed. Unlocking checks the entered key, saves the registration when it
' is valid, and refreshes the display either way. Closing without an OK result restores a changed
' answer key from the snapshot, rechecks it and stores it in the ProductKey setting.
Imports System.ComponentModel
Imports SellaVia

Public Class frmRegistration

    Private _SoftReg As SoftReg.IHDSoftReg = SoftReg.SRFactory.SoftReg()
    ''' <summary>
    ''' Used when closing to roll back an unconfirmed key.
    ''' </summary>
    Private AnswerKeyBuffer As String = String.Empty
    Private _msgText(1) As String

    Private Sub SetLanguage()
    End Sub

    Private Sub frmRegistration_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            SetLanguage()

            AnswerKeyBuffer = _SoftReg.Answerkey

            RefreshValues()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            UnLockButton.Enabled = False
        End Try
    End Sub

    Private Sub UnLockButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UnLockButton.Click
        Dim OK As Boolean

        'Registration:
        OK = _SoftReg.Check(AnswerKeyTextBox.Text)

        If OK Then
            MessageBox.Show(My.Resources.Resources.TheAuthorisationCodeIsValid)
            _SoftReg.Save()
        Else
            MessageBox.Show(My.Resources.Resources.TheAuthorisationCodeIsNotValid)
        End If
        RefreshValues()
    End Sub

    Private Sub RefreshValues()
        RequestKeyTextBox.Text = _SoftReg.Requestkey
        ExpirationDateLabel.Text = _SoftReg.ExpirationDate.ToShortDateString
        RemainingTermLabel.Text = _SoftReg.RemainingTerm.ToString
    End Sub

    Private Sub frmRegistration_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If Not DialogResult = System.Windows.Forms.DialogResult.OK Then
            If Not _SoftReg.Answerkey = AnswerKeyBuffer Then
                _SoftReg.Answerkey = AnswerKeyBuffer
                _SoftReg.Check()
                SellaVia.Setting.SetValue("ProductKey", "AnswerKey", _SoftReg.Requestkey, _SoftReg.Answerkey)
            End If
        End If
    End Sub

End Class
