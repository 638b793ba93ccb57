Imports SellaVia.Common
Imports SellaVia.Validating

Public Interface IValidatingManager
    'Bereinigt solle die Validatingmessage bereinigt werden

    Property Handled As Boolean
    ''' <summary>
    ''' Matches the controller's ManagerValidating event exactly, so it can be attached as that
    ''' event's handler.
    ''' </summary>
    Sub ManagerValidating(ByVal sender As Object, ByVal e As ManagerValidatingEventArgs)

End Interface
