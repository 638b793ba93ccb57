' Holds the full input set for one Mvx calculation in a single sealed object, so geometry,
' internal forces, load factor, cover values, bearing properties, concrete class strings and the
' two data-element factories travel together. The shared Create function is the only logic: it
' copies each argument into the property of the same name through an object initializer and
' returns the new instance. Nothing is validated, defaulted or converted here, and the concrete
' classes stay raw strings.
Imports SellaVia.Measurement
Imports HIT.Contract
Imports HIT.Data.Contracts
Imports HIT.Project

Namespace Mvx
Public NotInheritable Class Parameter
    Implements ICustomDataElementFactoryParameter
    Public Property CustomDataElementFactory As ICustomDataElementFactory Implements ICustomDataElementFactoryParameter.CustomDataElementFactory 'gemacht, damit die Erzeugung und Verarbeitung der Einzelstäbe in die Zuständigkeit der Elemente fällt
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
    Public Property SlabType As SlabType
    Public Property ConcreteMin As String
    Public Property ConcreteSlab As String
    ''' <summary>
    ''' Arguments are positional and many share a type: l, h, m_1, m_2, v_1, v_2, loadFactor, nomC
    ''' and maximumUtilization are Double, and geometryCase and the two concrete classes are String.
    ''' A swapped argument therefore still compiles and lands in the wrong property. An instance
    ''' built with New instead keeps 0 or Nothing in every property that is not set.
    ''' </summary>
    Public Shared Function Create(l As Double, h As Double, insulatingWidth As EInsulatingWidth, m_1 As Double, m_2 As Double, v_1 As Double, v_2 As Double, staticForces As IStaticForces, loadFactor As Double, nomC As Double, incTopCoverConstructive As Integer, bearingProperties As IBearingProperties, dataElementFactory As IHitDataElementFactory, customDataElementFactory As ICustomDataElementFactory, maximumUtilization As Double, geometryCase As String, slabType As SlabType, concreteMin As String, concreteSlab As String) As Parameter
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
            .ConcreteMin = concreteMin,
            .ConcreteSlab = concreteSlab
        }
    End Function
End Class
End Namespace
