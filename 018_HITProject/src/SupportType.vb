''' <summary>
''' These are the support condition choices. The NL design code defaults to Hinged.
''' </summary>
Public Enum SupportType
    Fixed
    Hinged
    Unsupported
End Enum
