' Bundles the inputs of one calculation case into a single mutable object: geometry and load
' numbers, forces, bearing data, data-element factories, concrete and slab settings, and pluggable
' strategies. Create fills every property from its arguments except FallbackProvider and
' ShearbarDiameterNameConvert, which callers must set afterwards when needed. Because the class
' implements the three single-property interfaces, consumers needing only the custom factory, the
' height-offset calculation or the angle provider can receive this object through the narrower
' interface.
Imports HIT.Contract
Imports HIT.Project

Namespace Zvx
    Public NotInheritable Class Parameter
        Implements ICustomDataElementFactoryParameter, IHeightOffsetOdCalculationParameter, IAngleProviderParameter
        ''' <summary>
        ''' The three interface-backed properties are ordinary auto-properties, so reading one
        ''' through its interface or directly on Parameter returns the same stored value.
        ''' </summary>
        Public Property CustomDataElementFactory As ICustomDataElementFactory Implements ICustomDataElementFactoryParameter.CustomDataElementFactory
        Public Property resistanceCalculationHeightOffsetOD As IResistanceCalculationHeightOffsetOd Implements IHeightOffsetOdCalculationParameter.resistanceCalculationHeightOffsetOD
        Public Property AngleProvider As IShearReinforcementAngleProvider Implements IAngleProviderParameter.AngleProvider

        Public Property l As Double
        Public Property h As Double
        Public Property insulatingWidth As EInsulatingWidth
        Public Property m As Double
        Public Property q As Double
        Public Property staticForces As IStaticForces
        Public Property loadFactor As Double
        Public Property nomC As Double
        Public Property incTopCoverConstructive As Integer
        Public Property BearingProperties As IBearingProperties
        Public Property DataElementFactory As IHitDataElementFactory
        Public Property MaximumUtilization As Double

        Public Property GeometryCase As String
        Public Property SlabType As SlabType
        Public Property ConcreteMin As String
        Public Property ConcreteSlab As String
        Public Property MinShearbarDiameter As Double
        Public Property IsCorner As Boolean
        Public Property Direction As String

        ''' <summary>
        ''' Create does not assign this property or the converter below, so both stay Nothing after
        ''' Create until a caller sets them, and code invoking them must expect that.
        ''' </summary>
        Public Property FallbackProvider As Func(Of Elements.Poco.Hit2Resistance, IHitResistance)
        Public Property ShearbarDiameterNameConvert As Func(Of Double, String)
        ''' <summary>
        ''' Create stores the caller's list reference rather than a copy, so later changes to that
        ''' list by either side are visible to both.
        ''' </summary>
        Public Property elementConditions As List(Of IDictionary(Of String, String))

        ''' <summary>
        ''' Arguments are positional and their order differs from the property order
        ''' (customDataElementFactory follows dataElementFactory,
        ''' resistanceCalculationHeightOffsetOD follows maximumUtilization), so callers passing them
        ''' without names must follow this signature exactly. No argument is checked, so Nothing or
        ''' out-of-range values are stored as given.
        ''' </summary>
        Public Shared Function Create(ByVal l As Double,
                                      ByVal h As Double,
                                      ByVal insulatingWidth As EInsulatingWidth,
                                      ByVal m As Double,
                                      ByVal q As Double,
                                      ByVal staticForces As IStaticForces,
                                      ByVal loadFactor As Double,
                                      ByVal nomC As Double,
                                      ByVal incTopCoverConstructive As Integer,
                                      ByVal bearingProperties As IBearingProperties,
                                      ByVal dataElementFactory As IHitDataElementFactory,
                                      ByVal customDataElementFactory As ICustomDataElementFactory,
                                      ByVal maximumUtilization As Double,
                                      ByVal resistanceCalculationHeightOffsetOD As IResistanceCalculationHeightOffsetOd,
                                      ByVal geometryCase As String,
                                      ByVal slabType As SlabType,
                                      ByVal concreteMin As String,
                                      ByVal concreteSlab As String,
                                      ByVal minShearbarDiameter As Double,
                                      ByVal isCorner As Boolean,
                                      ByVal direction As String,
                                      ByVal angleProvider As IShearReinforcementAngleProvider,
                                      elementConditions As List(Of IDictionary(Of String, String))) As Parameter
            ' The object initializer runs after the parameterless constructor, so each listed
            ' property receives its argument and any unlisted property keeps its type's default
            ' value.
            Return New Parameter With {
                .l = l,
                .h = h,
                .insulatingWidth = insulatingWidth,
                .m = m,
                .q = q,
                .staticForces = staticForces,
                .loadFactor = loadFactor,
                .nomC = nomC,
                .incTopCoverConstructive = incTopCoverConstructive,
                .BearingProperties = bearingProperties,
                .DataElementFactory = dataElementFactory,
                .CustomDataElementFactory = customDataElementFactory,
                .MaximumUtilization = maximumUtilization,
                .resistanceCalculationHeightOffsetOD = resistanceCalculationHeightOffsetOD,
                .GeometryCase = geometryCase,
                .SlabType = slabType,
                .ConcreteMin = concreteMin,
                .ConcreteSlab = concreteSlab,
                .MinShearbarDiameter = minShearbarDiameter,
                .IsCorner = isCorner,
                .Direction = direction,
                .AngleProvider = angleProvider,
                .elementConditions = elementConditions
            }
        End Function

    End Class
End Namespace
