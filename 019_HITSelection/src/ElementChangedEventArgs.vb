''' <summary>
''' Carries the index of a list entry being replaced to the before- and after-change event handlers.
''' </summary>
Class ElementChangedEventArgs
    Inherits EventArgs


    Private _index As Integer

    Public ReadOnly Property Index As Integer
        Get
            Return _index
        End Get
    End Property


    Public Sub New(ByVal index As Integer)

        _index = index

    End Sub

End Class
