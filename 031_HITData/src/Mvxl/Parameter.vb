' Holds the inputs for one MVXL element selection: element length l and height h, insulating
' width, design moments and shears, static forces with their load factor, cover values, bearing
' properties, data factories, the utilization limit, the geometry case, the slab type, the
' shear-reinforcement angle provider and the two concrete strings. Create fills every property in
' one step.
Imports HIT.Contract

Namespace Mvxl
''' <summary>
''' Also exposes the custom data-element factory and the angle provider through two shared
''' interfaces, so code working with those interfaces can read them.
''' </summary>
Public NotInheritable Class Parameter
    Implements ICustomDataElementFactoryParameter, IAngleProviderParameter

    Public Property CustomDataElementFactory As ICustomDataElementFactory Implements ICustomDataElementFactoryParameter.CustomDataElementFactory

    Public Property AngleProvider As IShearReinforcementAngleProvider Implements IAngleProviderParameter.AngleProvider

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

    Public Property incTopCoverConstructive As Integer

    Public Property BearingProperties As IBearingProperties

    Public Property DataElementFactory As IHitDataElementFactory

    Public Property MaximumUtilization As Double

    Public Property GeometryCase As String

    Public Property SlabType As Project.SlabType

    Public Property ConcreteMin As String

    Public Property ConcreteSlab As String

    ''' <summary>
    ''' Copies each argument into the property of the same name without checks or defaults, so
    ''' Nothing and zero values pass through unchanged.
    ''' </summary>
    Public Shared Function Create(ByVal l As Double, h As Double, insulatingWidth As EInsulatingWidth, ByVal m_1 As Double, ByVal m_2 As Double, ByVal v_1 As Double, ByVal v_2 As Double, ByVal staticForces As IStaticForces, ByVal loadFactor As Double, ByVal nomC As Double, ByVal incTopCoverConstructive As Integer, ByVal bearingProperties As IBearingProperties, ByVal dataElementFactory As IHitDataElementFactory, ByVal customDataElementFactory As ICustomDataElementFactory, ByVal maximumUtilization As Double, ByVal geometryCase As String, ByVal slabType As Project.SlabType, ByVal angleProvider As IShearReinforcementAngleProvider, ByVal concreteMin As String, ByVal ConcreteSlab As String) As Parameter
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
            .GeometryCase = geometryCase,
            .SlabType = slabType,
            .AngleProvider = angleProvider,
            .ConcreteMin = concreteMin,
            .ConcreteSlab = ConcreteSlab
        }
    End Function

End Class
End Namespace
