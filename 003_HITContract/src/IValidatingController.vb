' Declares a controller that is a view, a service and a validation kernel at once. Managers attach
' to it and detach from it, and it reports through the MessageListChanged and ManagerValidating
' events.
Imports System.ComponentModel
Imports SellaVia.Common
Imports SellaVia.Validating

Public Interface IValidatingController
    Inherits IView,               'Hier muss nichts weitergegeben werden
             IService,
             IValidationKernel           'Status ist Weitergabe

    Event MessageListChanged(ByVal sender As Object, ByVal e As MessageListEventArgs)
    Event ManagerValidating(ByVal sender As Object, ByVal e As ManagerValidatingEventArgs)

    Property Handled As Boolean
    ReadOnly Property Status As Status
    ReadOnly Property ValidatingValues As IValidatingValues
    ''' <summary>
    ''' IValidatingManager.ManagerValidating matches the signature of the ManagerValidating event,
    ''' so an implementation can subscribe an attached manager's handler to that event.
    ''' </summary>
    Sub Attach(ByVal manager As IValidatingManager)
    Sub Detach(ByVal manager As IValidatingManager)

    Sub MessageHandling(ByVal message As IValidatingMessage)

    <Obsolete("Sollte nur in Tests verwendet werden")>
    Property IgnoreChecksumEvents As Boolean 'Zum Testen der Rückgabewerte (Unabhängigkeit zur Notification)


End Interface
