' Holds inputs as settable properties: length, height and insulating width, allowed moments and
' shears, static forces and load factor, cover values, bearing and catalogue data sources, a
' utilisation limit and filter settings such as minimum shear-bar diameter and corner direction.
' The shared Create fills a new instance in one call, while the two delegate properties must be
' assigned separately.
Imports HIT.Contract
Imports HIT.Project

Namespace Ddl

    ''' <summary>
    ''' The two implemented interfaces are satisfied only by CustomDataElementFactory and
    ''' resistanceCalculationHeightOffsetOD, so code typed against them sees just those properties.
    ''' </summary>
    Public NotInheritable Class Parameter
        Implements ICustomDataElementFactoryParameter
        Implements IHeightOffsetOdCalculationParameter

        Public Property CustomDataElementFactory As ICustomDataElementFactory Implements ICustomDataElementFactoryParameter.CustomDataElementFactory

        Public Property resistanceCalculationHeightOffsetOD As IResistanceCalculationHeightOffsetOd Implements IHeightOffsetOdCalculationParameter.resistanceCalculationHeightOffsetOD
        Public Property l As Double
        Public Property h As Double
        Public Property insulatingWidth As EInsulatingWidth
        ''' <summary>
        ''' m_1 through v_2 are stored exactly as passed; no sign is applied in this class.
        ''' </summary>
        Public Property m_1 As Double
        Public Property m_2 As Double
        Public Property v_1 As Double
        Public Property v_2 As Double
        Public Property staticForces As IStaticForces
        Public Property loadFactor As Double
        Public Property nomC As Double
        Public Property incTopCoverConstructive As Integer
        Public Property BearingProperties As IBearingProperties
        Public Property DataElementFactory As IHitDataElementFactory


        Public Property MaximumUtilization As Double
        Public Property GeometryCase As String
        Public Property SlabType As SlabType
        Public Property ConcreteSlab As String
        Public Property MinShearbarDiameter As Double
        Public Property IsCorner() As Boolean
        Public Property Direction() As String

        ''' <summary>
        ''' Maps a Hit2Resistance to its fallback IHitResistance; Create has no argument for it, so
        ''' it stays Nothing until assigned.
        ''' </summary>
        Public Property FallbackProvider As Func(Of Elements.Poco.Hit2Resistance, IHitResistance)

        ''' <summary>
        ''' Turns a shear-bar diameter into its text name; like FallbackProvider it is left unset by
        ''' Create.
        ''' </summary>
        Public Property ShearbarDiameterNameConvert As Func(Of Double, String)

        ''' <summary>
        ''' Each argument goes to the property of the same name through an object initializer, so
        ''' positional order is the only mapping; swapping two Double arguments such as m_1 and v_1
        ''' at a call site still compiles.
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
                                      geometryCase As String,
                                      slabType As SlabType,
                                      concreteSlab As String,
                                      minShearbarDiameter As Double,
                                      isCorner As Boolean,
                                      direction As String) As Parameter
            Return New Parameter With {.l = l,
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
                .Direction = direction
            }
        End Function
    End Class
End Namespace
