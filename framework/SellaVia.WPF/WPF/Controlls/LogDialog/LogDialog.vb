Imports System.IO
Imports System.Windows
Imports System.Windows.Controls

Namespace WPF.Controlls.LogDialog

    ''' <summary>Shows a log file of the program, read-only.</summary>
    Public Class LogDialog
        Inherits Window

        ''' <summary>
        ''' Shows the file <paramref name="fileName"/> of the program's folder in the user's
        ''' application data, where SellaVia.Log writes its log.
        ''' </summary>
        Public Sub DisplayRelative(fileName As String)
            Dim program As String = If(Reflection.Assembly.GetEntryAssembly()?.GetName().Name, "SellaVia")
            Dim file As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), program, fileName)
            Title = file
            Width = 800
            Height = 500
            Content = New TextBox With {
                .Text = If(IO.File.Exists(file), IO.File.ReadAllText(file), String.Empty),
                .IsReadOnly = True,
                .FontFamily = New Media.FontFamily("Consolas"),
                .HorizontalScrollBarVisibility = ScrollBarVisibility.Auto,
                .VerticalScrollBarVisibility = ScrollBarVisibility.Auto}
            ShowDialog()
        End Sub

    End Class

End Namespace
