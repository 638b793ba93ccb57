' Abstract base for laying-section strategies that keeps the service provider, the static forces
' and a list of moment and shear combinations for subclasses. Subclasses supply GetElementList and
' FillCombiGroupMVList; MVHit2LayingSectionStrategy refills the combination list while building
' its element list.
Imports HIT.Contract
Imports FentaVan.Extensions
Imports FentaVan.Extensions.GuardExtensions

Public MustInherit Class LayingSectionStrategyBase
    Implements ILayingSectionStrategy

#Region " Constructors "
    Public Sub New(ByVal serviceContainer As IServiceProvider)
        m_serviceContainer = (serviceContainer.ThrowIfNull("serviceContainer"))
    End Sub
#End Region

#Region " Abstract members "
    Public MustOverride Function GetElementList() As List(Of ISelectableHitElement) Implements ILayingSectionStrategy.GetElementList
    Public MustOverride Sub FillCombiGroupMVList()
#End Region

#Region " Shared Members "
    Protected _CombiGroupMVList As New List(Of MaV)
    Protected ReadOnly m_serviceContainer As IServiceProvider
    Private m_staticForce As IStaticForces

    Protected Property StaticForces As IStaticForces Implements ILayingSectionStrategy.StaticForces
        Get
            Return m_staticForce
        End Get
        Set(ByVal value As IStaticForces)
            m_staticForce = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the live list instance, so callers see whatever a later FillCombiGroupMVList puts
    ''' there; the list is created with the object and is not replaced here.
    ''' </summary>
    Public ReadOnly Property CombiGroupMVList As List(Of MaV)
        Get
            Return _CombiGroupMVList
        End Get
    End Property
#End Region

#Region " Public Members "
    Public Property Direction() As String Implements ILayingSectionStrategy.Direction
    Public Property BearingProperties() As IBearingProperties Implements ILayingSectionStrategy.BearingProperties
#End Region
End Class
