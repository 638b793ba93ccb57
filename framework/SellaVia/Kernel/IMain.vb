Namespace Kernel

    ''' <summary>A program the launcher starts with the command line.</summary>
    Public Interface IMain
        Sub Main(args As String())
    End Interface

End Namespace
