Imports SellaVia.Common

Friend Class ElementLappingFactory
    ''' <summary>
    ''' Returns a new ElementLapping on every call. Nothing is shared.
    ''' </summary>
    Public Shared Function GetElementLapping(ByVal serviceContainer As IServiceProvider) As IElementLapping
        Dim eleSelect As IElementLapping = New ElementLapping(serviceContainer)
        Return eleSelect
    End Function
End Class
