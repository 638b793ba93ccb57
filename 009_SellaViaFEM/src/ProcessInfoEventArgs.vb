''' <summary>
''' Event data carrying one text message, given to the public constructor or set through InfoText
''' and read back from the same property.
''' </summary>
Public Class ProcessInfoEventArgs
    Inherits EventArgs

    Protected Sub New()

    End Sub

    Sub New(ByVal InfoText As String)
        _InfoText = InfoText
    End Sub

    Private _InfoText As String
    Public Property InfoText As String
        Get
            Return _InfoText
        End Get
        Set(ByVal Value As String)
            _InfoText = Value
        End Set
    End Property


End Class
