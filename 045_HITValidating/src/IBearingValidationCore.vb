''' <summary>
''' Callers get separate messages from GetMessageX and GetMessageY.
''' </summary>
Public Interface IBearingValidationCore
    Function GetMessageX() As ValidatingMessage
    Function GetMessageY() As ValidatingMessage
End Interface
