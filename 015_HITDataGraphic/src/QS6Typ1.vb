' A shear-reinforcement variant that keeps the base class's bending geometry and adds four extra
' dimensions. Only wAlpha, together with the base dBR, changes the reported length; l3, lh and
' wBeta are just stored.
Imports HIT.Contract.Old
Imports HIT.Contract

''' <summary>
''' Erweiterung der Standard-Schubbewehrung qs6typ1.vb
''' Benötigt weitere Parameter
''' </summary>
Public Class QS6Typ1
    Inherits ShearReinforcementStandard
    Implements IQS6Typ1

    ' Member für QS6Typ1
    Private m_l3 As Double
    Private m_wAlpha As Double
    Private m_wBeta As Double
    Private m_lh As Double

    ''' <summary>
    ''' Single-angle form: the base constructor uses alfa for both end angles.
    ''' </summary>
    Sub New(ByVal ds As Double, ByVal l1 As Double, ByVal l2 As Double, ByVal height As Double, ByVal alfa As Double, ByVal beta As Double, ByVal mirrored As Boolean, ByVal barType As Integer, ByVal l3 As Double, ByVal wAlpha As Double, ByVal wBeta As Double, ByVal lh As Double)
        MyBase.New(ds, l1, l2, height, alfa, beta, mirrored, barType)
        m_l3 = l3
        m_wAlpha = wAlpha
        m_wBeta = wBeta
        m_lh = lh
    End Sub
    ''' <summary>
    ''' Two-angle form: alfa1 and alfa2 go separately into the base length formula.
    ''' </summary>
    Sub New(ByVal ds As Double, ByVal l1 As Double, ByVal l2 As Double, ByVal height As Double, ByVal alfa1 As Double, ByVal alfa2 As Double, ByVal beta As Double, ByVal mirrored As Boolean, ByVal barType As Integer, ByVal l3 As Double, ByVal wAlpha As Double, ByVal wBeta As Double, ByVal lh As Double)
        MyBase.New(ds, l1, l2, height, alfa1, alfa2, beta, mirrored, barType)
        m_l3 = l3
        m_wAlpha = wAlpha
        m_wBeta = wBeta
        m_lh = lh
    End Sub
    ''' <summary>
    ''' Adds wAlpha minus half the bending diameter to the base length. With ds 8, dBR is 80, so a
    ''' base length of 1000 and wAlpha 50 give 1000 + 50 − 40 = 1010.
    ''' </summary>
    Public Overrides ReadOnly Property l As Double
        Get
            l = MyBase.l + wAlpha - dBR / 2
        End Get
    End Property
    ' Properties
    Public ReadOnly Property l3 As Double Implements IQS6Typ1.l3
        Get
            Return m_l3
        End Get
    End Property
    Public ReadOnly Property lh As Double Implements IQS6Typ1.lh
        Get
            Return m_lh
        End Get
    End Property
    Public ReadOnly Property wAlpha As Double Implements IQS6Typ1.wAlpha
        Get
            Return m_wAlpha
        End Get
    End Property
    Public ReadOnly Property wBeta As Double Implements IQS6Typ1.wBeta
        Get
            Return m_wBeta
        End Get
    End Property
End Class
