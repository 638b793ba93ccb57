''' <summary>
''' Contract for a startup step; Run accepts any number of untyped arguments.
''' </summary>
Public Interface IStartupCommand
    Sub Run(ParamArray args() As Object)
End Interface
