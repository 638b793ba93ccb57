''' <summary>
''' Declares a message list and a boolean check of one cutting variant.
''' </summary>
Public Interface IValidationKernel
    'Abweichend zu IValidationManager ==> wenig notwendig

    ReadOnly Property MessageList As List(Of IValidatingMessage)

    Function ValidateCuttingVariant(ByVal cuttingElementVariant As IList(Of ICuttingElement)) As Boolean


End Interface
