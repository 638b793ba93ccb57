Namespace WPF.Controlls

    ''' <summary>How a print preview scales its pages.</summary>
    Public Enum ZoomMode
        FullPage
        PageWidth
        TwoPages
        ActualSize
        CustomZoom
    End Enum

End Namespace
