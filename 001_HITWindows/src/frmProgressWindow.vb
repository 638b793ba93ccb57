''' <summary>
''' Starts the loading-circle animation as soon as the progress window loads.
''' </summary>
Public Class frmProgressWindow
    Private Sub frmProgressWindow_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadingCircle1.Active = True
    End Sub
End Class
