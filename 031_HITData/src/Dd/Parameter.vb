' Carries every input for building one set of DVL element candidates. The Dvl factory reads it for
' each resistance record it turns into an element. It implements two interfaces, so the same
' object can also be handed to code that only needs the custom data element factory or the height
' offset resistance calculation. Create fills every property except the two delegates, which must
' be assigned separately.
Imports HIT.Project
Imports HIT.Contract
Imports HIT.Data.Elements.Poco

Namespace Dd
Public NotInheritable Class Parameter
    Implements ICustomDataElementFactoryParameter, IHeightOffsetOdCalculationParameter

    Public Property CustomDataElementFactory As ICustomDataElementFactory Implements ICustomDataElementFactoryParameter.CustomDataElementFactory
    Public Property resistanceCalculationHeightOffsetOD As IResistanceCalculationHeightOffsetOd Implements IHeightOffsetOdCalculationParameter.resistanceCalculationHeightOffsetOD
    ''' <summary>
    ''' Element length. The Dvl factory compares it with 500 and 250, within 0.001, to pick half and
    ''' quarter variants, and writes l / 10 as three digits in the type code.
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
    ''' Added to nomC, and the sum is written with no decimals into the type code, e.g. nomC 30 plus
    ''' 5 gives "35".
    ''' </summary>
    Public Property incTopCoverConstructive As Integer
    ''' <summary>
    ''' A HightOffsetType other than None makes the Dvl factory append "-SK" to the type code and
    ''' copy the offset type onto the element.
    ''' </summary>
    Public Property BearingProperties As IBearingProperties 'SK
    Public Property DataElementFactory As IHitDataElementFactory
    ''' <summary>
    ''' Exclusive upper bound: an element is kept only when both its moment and its shear
    ''' utilization are strictly below this value.
    ''' </summary>
    Public Property MaximumUtilization As Double
    Public Property GeometryCase As String
    Public Property SlabType As SlabType
    Public Property ConcreteSlab As String
    ''' <summary>
    ''' Elements whose shearbar diameter is more than 0.001 below this value are skipped.
    ''' </summary>
    Public Property MinShearbarDiameter As Double
    Public Property IsCorner As Boolean
    ''' <summary>
    ''' Read only when IsCorner is True, and then must not be Nothing; "X" in any case marks the
    ''' element as on the head.
    ''' </summary>
    Public Property Direction As String

    ''' <summary>
    ''' Provides a way to retrieve IHitResistance by elemnt key
    ''' </summary>
    ''' <remarks>
    ''' read HitElementKey to know what key values are used.
    ''' </remarks>
    Public Property FallbackProvider As Func(Of Hit2Resistance, IHitResistance)

    ''' <summary>
    ''' Converts 12,16,.. to given name for corresponding shearbar diameter values.
    ''' </summary>
    Public Property ShearbarDiameterNameConvert As Func(Of Double, String)

    ''' <summary>
    ''' Copies each argument into the property of the same name. FallbackProvider and
    ''' ShearbarDiameterNameConvert are left unset; the Dvl factory invokes
    ''' ShearbarDiameterNameConvert, and FallbackProvider in its Hit2Resistance overload, without a
    ''' null check, so set them before use.
    ''' </summary>
    Public Shared Function Create(l As Double, h As Double, insulatingWidth As EInsulatingWidth, m_1 As Double, m_2 As Double,
                                  v_1 As Double, v_2 As Double, staticForces As IStaticForces, loadFactor As Double,
                                  nomC As Double, incTopCoverConstructive As Integer, bearingProperties As IBearingProperties, dataElementFactory As IHitDataElementFactory, customDataElementFactory As ICustomDataElementFactory, maximumUtilization As Double, resistanceCalculationHeightOffsetOD As IResistanceCalculationHeightOffsetOd, geometryCase As String, slabType As SlabType, concreteSlab As String, minShearbarDiameter As Double, isCorner As Boolean, direction As String) As Parameter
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
            .Direction = direction
        }
    End Function

End Class
End Namespace
