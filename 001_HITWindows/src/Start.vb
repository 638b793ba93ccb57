''' <summary>The shortest start: the launcher that created the configured IMain is absent.</summary>
Public Module Start
    <STAThread>
    Public Sub Main()
        Dim p As New Program()
        p.Main(Environment.GetCommandLineArgs())
    End Sub
End Module
