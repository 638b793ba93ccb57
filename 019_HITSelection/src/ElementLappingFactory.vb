' Returns a new ElementLapping bound to the given service provider on every call.
Imports SellaVia.Common

Friend Class ElementLappingFactory
    Public Shared Function GetElementLapping(ByVal serviceContainer As IServiceProvider) As IElementLapping
        Return New ElementLapping(serviceContainer)
    End Function
End Class
