''' <summary>
''' Judges one cutting variant as a whole list, and the result is only pass or fail.
''' </summary>
Public Interface IValidationKernel
    'Abweichend zu IValidationManager ==> wenig notwendig

    Function ValidateCuttingVariant(ByVal cuttingElementVariant As IList(Of ICuttingElement)) As Boolean


End Interface
