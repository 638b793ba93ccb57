' Serializable holder of the Double values M1, M2, V1, V2, UtilM and UtilV and the unit strings
' UnitM and UnitV, read through IHitResistance. The public properties have Friend setters, so only
' code in this assembly fills an instance; until then a reader sees the field defaults of zero and
' empty strings.
Imports HIT.Contract

<Serializable>
Public Class HitResistance
    Implements IHitResistance

    Private m_m1 As Double = 0
    Private m_m2 As Double = 0
    Private m_v1 As Double = 0
    Private m_v2 As Double = 0

    Private m_unitM As String = String.Empty
    Private m_unitV As String = String.Empty

    Private m_utilM As Double = 0
    Private m_utilV As Double = 0

    Public Property M1 As Double Implements IHitResistance.M1
        Get
            Return m_m1
        End Get
        Friend Set(value As Double)
            m_m1 = value
        End Set
    End Property

    Public Property M2 As Double Implements IHitResistance.M2
        Get
            Return m_m2
        End Get
        Friend Set(value As Double)
            m_m2 = value
        End Set
    End Property

    Public Property UnitM As String Implements IHitResistance.UnitM
        Get
            Return m_unitM
        End Get
        Friend Set(value As String)
            m_unitM = value
        End Set
    End Property

    Public Property UnitV As String Implements IHitResistance.UnitV
        Get
            Return m_unitV
        End Get
        Friend Set(value As String)
            m_unitV = value
        End Set
    End Property

    ''' <summary>
    ''' Declared Private, so UtilM is reachable only inside this class or through an IHitResistance
    ''' reference, and through that reference its setter is not limited to the assembly like the
    ''' other values.
    ''' </summary>
    Private Property UtilM As Double Implements IHitResistance.UtilM
        Get
            Return m_utilM
        End Get
        Set(value As Double)
            m_utilM = value
        End Set
    End Property

    ''' <summary>
    ''' Same access rule as UtilM.
    ''' </summary>
    Private Property UtilV As Double Implements IHitResistance.UtilV
        Get
            Return m_utilV
        End Get
        Set(value As Double)
            m_utilV = value
        End Set
    End Property

    Public Property V1 As Double Implements IHitResistance.V1
        Get
            Return m_v1
        End Get
        Friend Set(value As Double)
            m_v1 = value
        End Set
    End Property

    Public Property V2 As Double Implements IHitResistance.V2
        Get
            Return m_v2
        End Get
        Friend Set(value As Double)
            m_v2 = value
        End Set
    End Property

End Class
