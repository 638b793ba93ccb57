Imports System.Windows.Forms

''' <summary>Shows the program's log file (RTF) read-only.</summary>
Public Class frmLog
    Inherits Form

    Private ReadOnly _text As New RichTextBox() With {.Dock = DockStyle.Fill, .ReadOnly = True}

    Public Sub New()
        Text = "Log"
        Size = New System.Drawing.Size(640, 480)
        StartPosition = FormStartPosition.CenterParent
        Controls.Add(_text)
    End Sub

    ''' <summary>Shows the log file as a dialog; a missing file is named in the window.</summary>
    Public Sub Display(fileName As String)
        If IO.File.Exists(fileName) Then
            _text.LoadFile(fileName, RichTextBoxStreamType.RichText)
        Else
            _text.Text = "The log file " & fileName & " does not exist."
        End If
        ShowDialog()
    End Sub
End Class
