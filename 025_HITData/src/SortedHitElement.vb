''' <summary>
''' Serializable generic type constrained to IHitElement, with only a default constructor.
''' </summary>
<Serializable>
Public Class SortedHitElement(Of T As Contract.IHitElement)

    ''' <summary>
    ''' Standard-Konstruktor 
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

End Class
