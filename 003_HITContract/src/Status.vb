''' <summary>
''' Values rise from OK 0 to isError 3, so comparing values or taking the maximum follows this
''' order. The callers' other spellings are members with the same value.
''' </summary>
Public Enum Status
    OK = 0
    Info = 1
    Information = Info
    Info_ = Info
    Hint = Info
    Warning = 2
    Warning_ = Warning
    InputNecessary_ = Warning
    isError = 3
    [Error] = isError
    Err_ = isError
    Errormessage = isError
    Failed = isError
    Fault = isError
    Critical = isError
    CheckError = isError
    NotOK = isError
End Enum
