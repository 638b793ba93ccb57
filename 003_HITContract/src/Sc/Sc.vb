Imports SellaVia.Math
Imports SellaVia.Measurement

Namespace Sc

    ''' <summary>The two sections of an SC element that forces are given for.</summary>
    Public Enum EScSection
        ''' <summary>
        ''' IScForces.Section tags a force set with one of these two values, and IScSearch has a
        ''' separate resistance query for each section.
        ''' </summary>
        SectionA
        SectionB
    End Enum

    ''' <summary>
    ''' One value for each of the four bar interfaces below; IScReinforcementBar.BarType carries it
    ''' next to the bar's concrete interface type.
    ''' </summary>
    Public Enum EBarType
        Shear
        Tension
        Pressure
        Stirrup
    End Enum

    ''' <summary>Turning sense of an arc bar part.</summary>
    Public Enum EMathDirection
        CW = 0
        ''' <summary>
        ''' ClockWork is a second name for the same value 0 as CW, so the two compare equal; because
        ''' 0 is also the default of the enum, an unset Rotation reads as CW.
        ''' </summary>
        ClockWork = CW
        CCW = 1
    End Enum

    ''' <summary>An SC element with its resistances and utilisations.</summary>
    Public Interface IScElement
        Inherits IHitElement, IComparable(Of IScElement)

        ''' <summary>
        ''' Shadows hides the member of the same name inherited through IHitElement, so a caller
        ''' typed as IScElement sees this read-write declaration; an implementing class must still
        ''' implement both.
        ''' </summary>
        Shadows Property IsElementOnTheHead As Boolean
        ''' <summary>
        ''' The three allow_ resistances pair with the three settable utiliz_ values by suffix
        ''' (Mminus, Mplus, Vplus); the utilisations are plain Doubles that callers set, not values
        ''' the interface derives.
        ''' </summary>
        ReadOnly Property allow_Mminus As PointMoment
        ReadOnly Property allow_Mplus As PointMoment
        ReadOnly Property allow_Vplus As Pointload
        Property utiliz_Mminus As Double
        Property utiliz_Mplus As Double
        Property utiliz_Vplus As Double
        Property StaticForces As IScForces
        Property Data As IHit2DataElement

    End Interface

    ''' <summary>
    ''' ICloneable.Clone returns Object, so a copy must be cast back to IScForces before use.
    ''' </summary>
    Public Interface IScForces
        Inherits IStaticForces, ICloneable

        ''' <summary>
        ''' The three extremes are read-only, while Section is settable and decides which of the two
        ''' sections this force set belongs to.
        ''' </summary>
        ReadOnly Property maxVEd As Pointload
        ReadOnly Property maxMEd As PointMoment
        ReadOnly Property minMEd As PointMoment
        Property Section As EScSection

    End Interface

    ''' <summary>
    ''' Adds no members of its own; it only joins the sum-element and SC-element contracts so that
    ''' one object can be used as either.
    ''' </summary>
    Public Interface IScSumElements
        Inherits IHitSumElements, IScElement
    End Interface

    Public Interface IScComponentPosition
        Property X As Double
        Property Y As Double
        Property Z As Double
    End Interface

    ''' <summary>A drawable part of an SC element, placed at StartPosition.</summary>
    Public Interface IScComponent
        Inherits IGraphicItem

        ''' <summary>
        ''' The position carries X, Y and Z, while the straight bar parts give their Direction only
        ''' as a 2D unit vector.
        ''' </summary>
        Property StartPosition As IScComponentPosition

    End Interface

    Public Interface IScReinforcmentBarPart
        Inherits IScComponent

        Property Diameter As Double
        Property StainlessSteel As Boolean

    End Interface

    Public Interface IScReinforcementBarPartStraight
        Inherits IScReinforcmentBarPart

        Property Length As Double
        Property Direction As UnitVector2D

    End Interface

    ''' <summary>An arc around (Mx, My) from ArcStart to ArcEnd, turning as Rotation says.</summary>
    Public Interface IScReinforcementBarPartArc
        Inherits IScReinforcmentBarPart

        Property Mx As Double
        Property My As Double
        Property ArcStart As Double
        Property ArcEnd As Double
        Property ArcRadius As Double
        Property Rotation As EMathDirection

    End Interface

    ''' <summary>
    ''' BarParts mixes straight and arc parts under their shared base type, so a reader has to test
    ''' each part's interface to know which geometry to use.
    ''' </summary>
    Public Interface IScReinforcementBar
        Inherits IScComponent

        Property BarType As EBarType
        Property BarParts As List(Of IScReinforcmentBarPart)

    End Interface

    Public Interface IScShearReinforcementBar
        Inherits IScReinforcementBar
    End Interface

    Public Interface IScStirrupBar
        Inherits IScReinforcementBar
    End Interface

    Public Interface IScTensionBar
        Inherits IScReinforcementBar

        ''' <summary>
        ''' A tension bar carries two nuts and one disc, while a pressure bar and a pressure anchor
        ''' each carry one nut and one disc.
        ''' </summary>
        Property Nut1 As IScNut
        Property Disc1 As IScDisc
        Property Nut2 As IScNut

    End Interface

    Public Interface IScPressureBar
        Inherits IScReinforcementBar

        Property Nut As IScNut
        Property Disc As IScDisc

    End Interface

    Public Interface IScNut
        Inherits IScComponent

        ''' <summary>
        ''' Size is an Integer, while the measured dimensions below are Doubles.
        ''' </summary>
        Property Size As Integer
        Property CornerWidth As Double
        Property WrenchSize As Double
        Property Height As Double

    End Interface

    Public Interface IScDisc
        Inherits IScComponent

        Property Size As Integer
        Property InnerDiameter As Double
        Property OuterDiameter As Double
        Property Thickness As Double

    End Interface

    Public Interface IScPressureAnchor
        Inherits IScComponent

        Property Length As Double
        Property TreadLength As Double
        Property BarDiameter As Double
        Property HeadLength As Double
        Property HeadWidth As Double
        Property HeadDepth As Double
        Property Nut As IScNut
        Property Disc As IScDisc

    End Interface

    Public Interface IScProtectiveBox
        Inherits IScComponent

        Property Width As Double
        Property Height As Double
        Property Depth As Double

    End Interface

    Public Interface ISCTaperedHolePlate
        Inherits IScComponent

        Property Width As Double
        Property Height As Double
        Property Depth As Double
        Property TaperedHoleX1 As Double
        Property TaperedHoleX2 As Double
        Property TaperedHoleY1 As Double
        Property TaperedHoleY2 As Double
        Property TaperedHoleLength As Double
        Property TaperedHoleDiameter As Double
        Property TaperedHoleAngle As Double
        Property Chamfer As Double
        Property RadiusOfRounding As Double

    End Interface

End Namespace
