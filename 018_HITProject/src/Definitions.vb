Imports SellaVia
Imports System


Public Enum ElementSorting
    <Description("Without")> Without = 0
    <Description("Price")> Price = 1
    <Description("BuildingPhysics")> BuildingPhysics = 2
    <Description("PriceAndBuildingPhysics")> PriceAndBuildingPhysics = 3
End Enum
Public Enum CuttingType
    ''' <summary>
    ''' The Description text differs from the member name, for example "OneMeterElements" for
    ''' I_MeterElements.
    ''' </summary>
    <Description("OneMeterElements")> I_MeterElements = 0
    <Description("OneMeterElementsAndModules")> II_MeterElements_Module = 1
    <Description("OneMeterElementsAndInfills")> III_Module_InfillBlocks = 2
    <Description("PointSupport")> IV_PointSupport = 3
End Enum

''' <summary>
''' There are no explicit values, so CustomFit is 0 and Endless is 1 by declaration order.
''' </summary>
Public Enum EElementsCuttingWasteOptimization
    <Description("CustomFit")> CustomFit
    <Description("Endless")> Endless
End Enum

Public Enum FireProtectionType
    ''' <summary>
    ''' None
    ''' </summary>
    <Description("None")> None = 0
    ''' <summary>
    ''' F90
    ''' </summary>
    <Description("F90")> F90 = 1
End Enum
''' <summary>
''' Unlike the other enums here, these members carry no Description.
''' </summary>
Public Enum BearingPieceType
    ' 034 (HIT.Graphic) names the one-piece bearing (one height offset of its own) V and the bearing
    ' made of parts H. Each stands before its first name: ToString (as a bearing's piece is saved)
    ' finds a value by binary search over the names in this (value) order, which with these eight
    ' lands on the second of each pair.
    V = OnePiece
    OnePiece = 0
    H = Multipiece
    Multipiece = 1
    ' A point bearing, which 001's CalculationCommand leaves unmerged.
    Point = 2
    ' Further kinds 034 (HIT.Graphic) reads.
    steel = 102
    HitBearingPaper = 103
    BXECK = 104
End Enum

''' <summary>
''' Class of a bearing part. The HIT2 minimum bearing length (045) is not required of C0, C6 and
''' Custom parts.
''' </summary>
Public Enum BearingClassType
    C0
    C1
    C2
    C3
    C4
    C5
    C6
    Custom
End Enum

Public Delegate Sub DataChangedHandler(ByVal sender As Object, ByVal e As EventArgs)
