Imports System.IO

Namespace Log

    ''' <summary>The kind of a log entry.</summary>
    Public Enum ELogType
        Debug
        Trace
        RUN
        PRINT
        [Error]
        Err
        ERRORLOG
        Exception
    End Enum

    ''' <summary>Writes entries into the program's log file, &lt;application data&gt;\&lt;program&gt;\&lt;program&gt;.log.</summary>
    Public NotInheritable Class LogWriter

        Private Shared ReadOnly s_lock As New Object

        Private Sub New()
        End Sub

        Private Shared ReadOnly Property LogFile As String
            Get
                Dim program As String = If(Reflection.Assembly.GetEntryAssembly()?.GetName().Name, "SellaVia")
                Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), program, program & ".log")
            End Get
        End Property

        ''' <summary>Appends the exception, with the data (e.g. the position's XML) when given.</summary>
        Public Shared Sub Write(type As ELogType, ex As System.Exception, Optional data As String = Nothing)
            Dim entry As New Text.StringBuilder
            entry.AppendLine($"{DateTime.Now:yyyy-MM-dd HH:mm:ss} [{type}] {ex?.GetType().FullName}: {ex?.Message}")
            If ex IsNot Nothing Then entry.AppendLine(ex.StackTrace)
            If data IsNot Nothing Then entry.AppendLine(data)
            SyncLock s_lock
                Directory.CreateDirectory(Path.GetDirectoryName(LogFile))
                File.AppendAllText(LogFile, entry.ToString())
            End SyncLock
        End Sub

    End Class

    Public NotInheritable Class Logger

        Private Sub New()
        End Sub

        ''' <summary>The caller's stack, one frame a line, with file and line where known.</summary>
        Public Shared Function CurrentStackCustomizedLog() As String
            Return New Diagnostics.StackTrace(1, True).ToString()
        End Function

    End Class

End Namespace
