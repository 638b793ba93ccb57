' Creates HT graphic elements from a type string or an existing element, and uses an
' HTElementProvider to decide which type strings belong to HT.
Imports HIT.Contract

NotInheritable Class HtGraphicElementFactory
    Implements IGraphicElementFactory(Of IHTElement)

    Private _ElementProvider As IHTDataElementProvider = New HTElementProvider()

    ReadOnly Property ElementProvider As IHTDataElementProvider
        Get
            Return _ElementProvider
        End Get
    End Property

    Public Function IsCorrectTypeString([type] As String) As Boolean Implements IGraphicElementFactory(Of IHTElement).IsCorrectTypeString
        Return ElementProvider.CanProvide([type])
    End Function

    Public Function Create([type] As String, serviceProvider As IServiceProvider) As IGraphicElement Implements IGraphicElementFactory(Of IHTElement).Create
        ' Repeats the CanProvide check, so a direct caller gets Nothing for an unknown type
        ' instead of an element.
        If ElementProvider.CanProvide([type]) Then
            Return New HTGraphicElement([type], serviceProvider)
        End If

        Return Nothing
    End Function

    Public Function Create(element As IHTElement, serviceProvider As IServiceProvider) As IGraphicElement Implements IGraphicElementFactory(Of IHTElement).Create
        ' No check is made here; the element is passed straight to the HTGraphicElement
        ' constructor.
        Return New HTGraphicElement(element, serviceProvider)
    End Function
End Class
