' Distinguishes the two kinds of extreme value, minimum and maximum.
Imports HIT.Contract
Imports SellaVia.Contracts
Imports SellaVia.Math
Imports HIT.HEOArea
#Region "Enums"

Public Enum EExtremeValueType
    Min
    Max
End Enum
#End Region
