Imports System.IO
Imports System.Windows.Forms

''' <summary>Facts about the machine the program runs on.</summary>
Public NotInheritable Class Environments

    Private Sub New()
    End Sub

    ''' <summary>"Local", or "TerminalServer" when the process runs in a remote terminal session.</summary>
    Public Shared Function GetTypeOfRuntimeEnvironment() As String
        Return If(SystemInformation.TerminalServerSession, "TerminalServer", "Local")
    End Function

    ''' <summary>
    ''' Copies the files of the program's <paramref name="folder"/> (next to the executable) into
    ''' the same folder under <paramref name="path"/>, leaving files that are there already.
    ''' </summary>
    Public Shared Sub CopyDatabases(path As String, Optional folder As String = "Data")
        Dim source As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, folder)
        If Not Directory.Exists(source) Then Return
        Dim target As String = IO.Path.Combine(path, folder)
        Directory.CreateDirectory(target)
        For Each file In Directory.GetFiles(source)
            Dim targetFile As String = IO.Path.Combine(target, IO.Path.GetFileName(file))
            If Not IO.File.Exists(targetFile) Then IO.File.Copy(file, targetFile)
        Next
    End Sub

End Class
