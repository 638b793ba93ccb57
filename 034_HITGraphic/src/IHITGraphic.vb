''' <summary>
''' Interface for all graphic objects in the HIT context, e.g. views like FoundationView. 
''' </summary>
Friend Interface IHITGraphic
    ''' <summary>
    ''' Friend-only. Unlike IGraphic.Init, this takes the position to display.
    ''' </summary>
    Sub Init(ByVal position As Project.HitPosition)
    Sub Modify(ByVal changedProperty As String)
    Sub InitPrinting(ByVal specification As String)
End Interface
