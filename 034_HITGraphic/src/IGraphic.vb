''' <summary>
''' Interface for all graphic objects, e.g. views like BeamView. 
''' </summary>
Public Interface IGraphic
    ''' <summary>
    ''' Not inherited from IDisposable, so Using cannot take an IGraphic.
    ''' </summary>
    Sub Dispose()
    Sub Init()
    Sub InitPrinting(ByVal specification As String)
End Interface
