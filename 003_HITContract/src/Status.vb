''' <summary>
''' Values rise from Ok 0 to isError 3, so comparing values or taking the maximum follows this
''' order.
''' </summary>
Public Enum Status
    Ok = 0
    Info = 1
    Warning = 2
    isError = 3
End Enum
