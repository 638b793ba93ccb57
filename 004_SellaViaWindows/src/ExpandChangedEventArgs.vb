''' <summary>
''' Carries the new expanded state, fixed at construction, to ExpandChanged handlers of ExpandButton
''' and ExpandFrame.
''' </summary>
Public Class ExpandChangedEventArgs
    Inherits EventArgs

    Private _Expand As Boolean

    Public ReadOnly Property Expand() As Boolean
        Get
            Return _Expand
        End Get
    End Property

    Public Sub New(ByVal expand As Boolean)
        _Expand = expand
    End Sub

End Class
