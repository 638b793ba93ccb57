''' <summary>
''' Extends the contract validation kernel with a replaceable message list, a change event, and
''' validation triggered by property name.
''' </summary>
Public Interface IValidatingKernel : Inherits Contract.IValidationKernel
    Shadows Property MessageList As List(Of Contract.IValidatingMessage)
    Event MessageListChanged(ByVal sender As Object, ByVal e As Contract.MessageListEventArgs)
    Sub ToValidate(ByVal propertyName As String)
End Interface
