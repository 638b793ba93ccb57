''' <summary>
''' These are the support condition choices. The NL design code defaults to Hinged.
''' </summary>
Public Enum SupportType
    Fixed
    Hinged
    Unsupported
    ' The names 034 (HIT.Graphic) reads: the line-bearing kinds, and the side or shape of a support.
    FixedBearing = Fixed
    FreeBearing = Hinged
    ElasticBearing = 100
    left = 101
    right = 102
    RoundPillar = 103
    CutSupport = 104
End Enum
