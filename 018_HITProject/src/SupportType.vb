''' <summary>
''' These are the support condition choices. The NL design code defaults to Hinged.
''' </summary>
Public Enum SupportType
    Fixed
    Hinged
    Unsupported
    ' Further kinds 034 (HIT.Graphic) reads: an elastic line bearing, and the side or shape of a support.
    ElasticBearing = 100
    left = 101
    right = 102
    RoundPillar = 103
    CutSupport = 104
End Enum
