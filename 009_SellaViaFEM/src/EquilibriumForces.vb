''' <summary>
''' Holds a load-case label and two summed vertical values, SumVz and SumRVz, as a plain record with
''' no checks or computation. The three-argument constructor sets all three at once, while the empty
''' one leaves the label as an empty string and both sums at zero.
''' </summary>
Public Class EquilibriumForces
    Public Property LoadCase() As String
        Get
            Return m_LoadCase
        End Get
        Set(ByVal value As String)
            m_LoadCase = value
        End Set
    End Property
    Private m_LoadCase As String = String.Empty

    Public Property SumVz() As Double
        Get
            Return m_SumVz
        End Get
        Set(ByVal value As Double)
            m_SumVz = value
        End Set
    End Property
    Private m_SumVz As Double = 0

    Public Property SumRVz() As Double
        Get
            Return m_SumRVz
        End Get
        Set(ByVal value As Double)
            m_SumRVz = value
        End Set
    End Property
    Private m_SumRVz As Double = 0
    Public Sub New()

    End Sub
    Public Sub New(ByVal LC As String, ByVal sum As Double, ByVal sumR As Double)
        m_LoadCase = LC
        m_SumVz = sum
        m_SumRVz = sumR
    End Sub

End Class
