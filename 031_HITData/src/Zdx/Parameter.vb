' Holds the inputs that Zdx.Factory reads while building and filtering elements, and exposes the
' calculator, angle provider and custom data factory through three interfaces. The shared Create
' fills most properties in one call, but leaves FallbackProvider and ShearbarDiameterNameConvert
' unset.
Imports HIT.Contract

Namespace Zdx
Public NotInheritable Class Parameter
    Implements ICustomDataElementFactoryParameter
    Implements IHeightOffsetOdCalculationParameter
    Implements IAngleProviderParameter

    Public Property CustomDataElementFactory As ICustomDataElementFactory Implements ICustomDataElementFactoryParameter.CustomDataElementFactory

    Public Property resistanceCalculationHeightOffsetOD As IResistanceCalculationHeightOffsetOd Implements IHeightOffsetOdCalculationParameter.resistanceCalculationHeightOffsetOD

    Public Property AngleProvider As IShearReinforcementAngleProvider Implements IAngleProviderParameter.AngleProvider

    ''' <summary>
    ''' The factory compares l with 500 and 250 within 0.001 to choose halving or quartering, and
    ''' prints l / 10 with three digits in the designation.
    ''' </summary>
    Public Property l As Double

    ''' <summary>
    ''' h is copied to each element and printed as h / 10 with no decimals in the designation.
    ''' </summary>
    Public Property h As Double

    Public Property insulatingWidth As EInsulatingWidth

    Public Property v_min As Double

    ''' <summary>
    ''' Only a positive v_max enables the concrete edge utilisation check for the OD height offset.
    ''' </summary>
    Public Property v_max As Double

    Public Property staticForces As IStaticForces

    Public Property loadFactor As Double

    Public Property nomC As Double

    Public Property incTopCoverConstructive As Integer

    Public Property BearingProperties As IBearingProperties

    Public Property DataElementFactory As IHitDataElementFactory

    ''' <summary>
    ''' Element utilisations must be strictly below this value, while the concrete edge utilisation
    ''' may equal it.
    ''' </summary>
    Public Property MaximumUtilization As Double

    Public Property GeometryCase As String

    Public Property SlabType As Project.SlabType


    Public Property ConcreteMin As String

    Public Property ConcreteSlab As String

    ''' <summary>
    ''' Shear bar diameters below this value minus 0.001 are skipped.
    ''' </summary>
    Public Property MinShearbarDiameter As Double

    Public Property IsCorner As Boolean

    Public Property Direction As String

    ''' <summary>
    ''' Only the Hit2Resistance overload of Factory.Create invokes this, once per element, so it
    ''' must be assigned before that call.
    ''' </summary>
    Public Property FallbackProvider As Func(Of Elements.Poco.Hit2Resistance, IHitResistance)

    ''' <summary>
    ''' Both Create overloads invoke this to append the diameter name to the designation. It must be
    ''' set separately, since Parameter.Create does not assign it.
    ''' </summary>
    Public Property ShearbarDiameterNameConvert As Func(Of Double, String)

    Public Property elementConditions As List(Of IDictionary(Of String, String))


    ''' <summary>
    ''' Arguments are matched by position, and several share the types Double or String. Swapping l
    ''' and h, or ConcreteMin and ConcreteSlab, would compile but change the results.
    ''' </summary>
    Public Shared Function Create(
                                 l As Double,
                                 h As Double,
                                 insulatingWidth As EInsulatingWidth,
                                 v_min As Double,
                                 v_max As Double,
                                 staticForces As IStaticForces,
                                 loadFactor As Double,
                                 nomC As Double,
                                 incTopCoverConstructive As Integer,
                                 bearingProperties As IBearingProperties,
                                 dataElementFactory As IHitDataElementFactory,
                                 customDataElementFactory As ICustomDataElementFactory,
                                 maximumUtilization As Double,
                                 resistanceCalculationHeightOffsetOD As IResistanceCalculationHeightOffsetOd,
                                 geometryCase As String, slabType As Project.SlabType, concreteMin As String,
                                 concreteSlab As String, minShearbarDiameter As Double, isCorner As Boolean,
                                 direction As String, angleProvider As IShearReinforcementAngleProvider, elementConditions As List(Of IDictionary(Of String, String))) As Parameter
        Return New Parameter With {.l = l, .h = h, .insulatingWidth = insulatingWidth, .v_min = v_min, .v_max = v_max,
                                  .staticForces = staticForces, .loadFactor = loadFactor, .nomC = nomC, .incTopCoverConstructive = incTopCoverConstructive,
            .BearingProperties = bearingProperties, .DataElementFactory = dataElementFactory, .CustomDataElementFactory = customDataElementFactory, .MaximumUtilization = maximumUtilization,
            .resistanceCalculationHeightOffsetOD = resistanceCalculationHeightOffsetOD, .GeometryCase = geometryCase, .SlabType = slabType, .ConcreteMin = concreteMin, .ConcreteSlab = concreteSlab,
            .MinShearbarDiameter = minShearbarDiameter, .IsCorner = isCorner, .Direction = direction, .AngleProvider = angleProvider, .elementConditions = elementConditions
                                 }
    End Function
End Class
End Namespace
