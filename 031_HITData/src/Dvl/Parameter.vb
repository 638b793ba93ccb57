Imports HIT.Contract
Imports HIT.Project

Namespace Dvl
    ''' <summary>
    ''' Input for one DVL selection run: geometry, design forces, cover, utilization limit, and the
    ''' factories that look up element data.
    ''' </summary>
    Public NotInheritable Class Parameter
        Implements ICustomDataElementFactoryParameter, IHeightOffsetOdCalculationParameter

        ''' <summary>
        ''' Bound to ICustomDataElementFactoryParameter, so code that holds only that interface
        ''' reads and writes this same property, not a separate copy.
        ''' </summary>
        Public Property CustomDataElementFactory As ICustomDataElementFactory Implements ICustomDataElementFactoryParameter.CustomDataElementFactory

        ''' <summary>
        ''' Implements the IHeightOffsetOdCalculationParameter member, and its lower-case start
        ''' matches that member's name. As with the factory above, the object is stored as given and
        ''' never rebuilt.
        ''' </summary>
        Public Property resistanceCalculationHeightOffsetOD As IResistanceCalculationHeightOffsetOd Implements IHeightOffsetOdCalculationParameter.resistanceCalculationHeightOffsetOD
        ''' <summary>
        ''' The numeric inputs from l through loadFactor are plain settable properties with no range
        ''' checks. Zero, negative or NaN values pass through Create unchanged and reach every
        ''' reader as given.
        ''' </summary>
        Public Property l As Double
        Public Property h As Double
        Public Property insulatingWidth As EInsulatingWidth
        Public Property m_1 As Double
        Public Property m_2 As Double
        Public Property v_1 As Double
        Public Property v_2 As Double
        Public Property staticForces As IStaticForces
        Public Property loadFactor As Double
        Public Property nomC As Double
        ''' <summary>
        ''' This is an Integer while the other numeric inputs are Double. The matching Create
        ''' argument is also Integer, so no rounding or conversion happens on assignment.
        ''' </summary>
        Public Property incTopCoverConstructive As Integer
        Public Property BearingProperties As IBearingProperties
        Public Property DataElementFactory As IHitDataElementFactory
        Public Property MaximumUtilization As Double
        ''' <summary>
        ''' GeometryCase, ConcreteSlab and Direction are free strings. Nothing here limits them to a
        ''' fixed set of values, and Nothing is accepted.
        ''' </summary>
        Public Property GeometryCase As String
        Public Property SlabType As SlabType
        Public Property ConcreteSlab As String
        Public Property MinShearbarDiameter As Double
        ''' <summary>
        ''' IsCorner defaults to False when an object is built without Create, because no
        ''' constructor sets it.
        ''' </summary>
        Public Property IsCorner As Boolean
        Public Property Direction As String
        ''' <summary>
        ''' Create never sets this or ShearbarDiameterNameConvert; both stay Nothing unless assigned
        ''' afterwards.
        ''' </summary>
        Public Property FallbackProvider As Func(Of HIT.Data.Elements.Poco.Hit2Resistance, IHitResistance)
        Public Property ShearbarDiameterNameConvert As Func(Of Double, String)

        ''' <summary>
        ''' Copies every argument one-to-one with no validation. Reference arguments are stored as
        ''' passed, so the caller and this parameter share the same factory, bearing and
        ''' static-force objects.
        ''' </summary>
        Public Shared Function Create(l As Double,
                                      h As Double,
                                      insulatingWidth As EInsulatingWidth,
                                      m_1 As Double,
                                      m_2 As Double,
                                      v_1 As Double,
                                      v_2 As Double,
                                      staticForces As IStaticForces,
                                      loadFactor As Double,
                                      nomC As Double,
                                      incTopCoverConstructive As Integer,
                                      bearingProperties As IBearingProperties,
                                      dataElementFactory As IHitDataElementFactory,
                                      customDataElementFactory As ICustomDataElementFactory,
                                      maximumUtilization As Double,
                                      resistanceCalculationHeightOffsetOD As IResistanceCalculationHeightOffsetOd,
                                      geometryCase As String, slabType As SlabType, concreteSlab As String,
                                      minShearbarDiameter As Double, isCorner As Boolean, direction As String) As Parameter
            ' Create is Shared, so each unqualified name on the right of these assignments can
            ' only mean a Create parameter, never an instance property. That holds even though VB
            ' ignores case and names such as bearingProperties and BearingProperties match. Every
            ' property stays publicly settable, so the returned object can still be changed after
            ' Create, for example to assign FallbackProvider.
            Return New Parameter With {
                .l = l,
                .h = h,
                .insulatingWidth = insulatingWidth,
                .m_1 = m_1,
                .m_2 = m_2,
                .v_1 = v_1,
                .v_2 = v_2,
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
                .ConcreteSlab = concreteSlab,
                .MinShearbarDiameter = minShearbarDiameter,
                .IsCorner = isCorner,
                .Direction = direction}
        End Function
    End Class
End Namespace
