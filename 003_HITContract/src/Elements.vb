Imports System.Drawing
Imports SellaVia.Measurement

''' <summary>
''' An element of a laying section. Implementations copy themselves through ICloneable.
''' </summary>
Public Interface IHitElement
    Inherits ICloneable

    Property Position As String
    Property Type As String
    Property MainType As String
    Property ArticleNumber As String
    Property h As Double
    Property Length As Double
    Property utiliz_M As Double
    Property utiliz_V As Double
    Property Weight As Double
    Property LoadFactor As Double
    ''' <summary>The derived element interfaces that set it declare it writable.</summary>
    ReadOnly Property IsElementOnTheHead As Boolean

End Interface

''' <summary>
''' A HIT2 element with its resistances, the utilisations and the static forces it was chosen for.
''' </summary>
Public Interface IHit2Element
    Inherits IHitElement, IComparable(Of IHit2Element)

    Shadows Property IsElementOnTheHead As Boolean
    Property allow_Mminus As Double
    Property allow_Mplus As Double
    Property allow_Vplus As Double
    Property allow_Vminus As Double
    Property unit_M As String
    Property unit_V As String
    Property M_to_utiliz_M As Double
    Property MRes_to_utiliz_M As Double
    Property V_to_utiliz_V As Double
    Property VRes_to_utiliz_V As Double
    Property DefaultSortIndex As Integer
    Property ConcreteEdgeFailure As IConcreteEdgeFailure
    ReadOnly Property Fallback As IHitResistance
    ReadOnly Property StaticForces As IStaticForces
    ReadOnly Property Data As IHit2DataElement
    ReadOnly Property Is1_3VRdStatisfied As Boolean
    ReadOnly Property HeightOffset As HeightOffsetType
    ReadOnly Property BuildingPhysics As IBuildingPhysics
    ReadOnly Property Costs As ICosts
    ReadOnly Property IsMedVedRatioSuccess As Boolean
    ReadOnly Property LimitMedVedRatio As Double
    ReadOnly Property Med_Ratio As Double
    ReadOnly Property Ved_Ratio As Double
    ReadOnly Property MedVedRatio As Double

End Interface

''' <summary>A corner element: a HIT2 element turned by Rotation with the given overlaps.</summary>
Public Interface IHit2CornerElement
    Inherits IHit2Element

    ReadOnly Property OverlapX As Linear
    ReadOnly Property OverlapY As Linear
    ReadOnly Property Rotation As Degree

End Interface

''' <summary>An HT element, which takes horizontal forces.</summary>
Public Interface IHTElement
    Inherits IHitElement, IComparable(Of IHTElement)

    ReadOnly Property Data As IHit2DataElement
    Property utiliz_HII As Double
    Property utiliz_HL As Double
    Property StaticForces As IHTForces
    Property HRdParallel As Pointload
    Property HRdPerpendicular As Pointload
    Property MRd As PointMoment

End Interface

Public Interface IBuildingPhysics
    Property ThermalConductivity_Lamda As Double
    Property ThermalResistance_R As Double
    Property PercentDifference As Double
End Interface

Public Interface ICosts
    Property Price As Double
    Property PercentExpensive As Double
End Interface

Public Interface IConcreteEdgeFailure
    Property Beta As Double
End Interface

''' <summary>The resistances of an element row; UtilM and UtilV are its utilisations.</summary>
Public Interface IHitResistance
    Property M1 As Double
    Property M2 As Double
    Property V1 As Double
    Property V2 As Double
    Property UnitM As String
    Property UnitV As String
    Property UtilM As Double
    Property UtilV As Double
End Interface

''' <summary>The static forces an element or laying section is designed for.</summary>
Public Interface IStaticForces
    Function Clone() As Object
End Interface

Public Interface IHit2StaticForcesLine
    Inherits IStaticForces

    ReadOnly Property maxM As LineMoment
    ReadOnly Property minM As LineMoment
    ReadOnly Property maxV As Lineload
    ReadOnly Property minV As Lineload
    ReadOnly Property assM_maxV As LineMoment
    ReadOnly Property assM_minV As LineMoment
    ReadOnly Property assV_maxM As Lineload
    ReadOnly Property assV_minM As Lineload

End Interface

Public Interface IHit2StaticForcesPoint
    Inherits IStaticForces

    ReadOnly Property maxM As PointMoment
    ReadOnly Property minM As PointMoment
    ReadOnly Property maxV As Pointload
    ReadOnly Property minV As Pointload

End Interface

Public Interface IHTForces
    Inherits IStaticForces, ICloneable

    ReadOnly Property HSd_parallel As Pointload
    ReadOnly Property HSd_perpendicular As Pointload
    ReadOnly Property MSd As PointMoment

End Interface

''' <summary>Elements of one type added up along a laying section.</summary>
Public Interface IHitSumElements
    Inherits IHitElement

    Property Count As Integer

End Interface

Public Interface IHit2SumElements
    Inherits IHitSumElements, IHit2Element
End Interface

Public Interface IHTSumElements
    Inherits IHitSumElements, IHTElement

    Shadows Property Data As IHit2DataElement

End Interface

Public Interface ITASumElements
    Inherits IHitSumElements, ITAElement

    Property Data As IHit2DataElement

End Interface

''' <summary>
''' A selectable place in a laying section: the chosen Element among the candidates in
''' ElementList. Clone copies the whole selection.
''' </summary>
Public Interface ISelectableHitElement
    Inherits ICloneable

    Delegate Sub ElementChangedEventHandler(sender As Object, e As EventArgs)

    Event ElementChanged As ElementChangedEventHandler

    Property Element As IHitElement
    ReadOnly Property ElementList As List(Of IHitElement)
    Property xStart As Double
    Property xEnd As Double
    Property DefaultSelecedIndex As Integer
    Property SpecialSortOrder As ESpecialSortOrder

End Interface

''' <summary>The selectable element for one element kind T, typed as T.</summary>
Public Interface ISelectableHitElement(Of T As IHitElement)
    Inherits ISelectableHitElement

    Shadows Property Element As T
    Shadows ReadOnly Property ElementList As List(Of T)

End Interface
