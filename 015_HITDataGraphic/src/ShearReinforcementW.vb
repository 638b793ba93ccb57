' A shear-reinforcement variant that stores three extra dimensions: l3, wAlpha and wBeta. It does
' not override l, so its length is exactly what the base constructor computes, unlike QS6Typ1,
' which adjusts it.
Imports HIT.Contract.Old

Public Class ShearReinforcementW
    Inherits ShearReinforcementStandard
    Implements IShearReinforcementW

    ' Zusätzliche Member
    Private _l3 As Double
    ''' <summary>
    ''' Only stored and returned; nothing in this class calculates with them.
    ''' </summary>
    Private _wAlpha As Double
    Private _wBeta As Double

    ''' <summary>
    ''' Single-angle form: alfa serves as both end angles in the base length calculation.
    ''' </summary>
    Sub New(ByVal ds As Double, ByVal l1 As Double, ByVal l2 As Double, ByVal height As Double, ByVal alfa As Double, ByVal beta As Double, ByVal mirrored As Boolean, ByVal barType As Integer, ByVal l3 As Double, ByVal wAlpha As Double, ByVal wBeta As Double)
        MyBase.New(ds, l1, l2, height, alfa, beta, mirrored, barType)
        _l3 = l3
        _wAlpha = wAlpha
        _wBeta = wBeta
        ' --------------------------------------------------------------------
        ' Ohne weitere Änderungen
        ' --------------------------------------------------------------------
    End Sub
    ''' <summary>
    ''' Two-angle form: the base constructor combines alfa1 and alfa2 in its length formula before
    ''' the extra values are stored.
    ''' </summary>
    Sub New(ByVal ds As Double, ByVal l1 As Double, ByVal l2 As Double, ByVal height As Double, ByVal alfa1 As Double, ByVal alfa2 As Double, ByVal beta As Double, ByVal mirrored As Boolean, ByVal barType As Integer, ByVal l3 As Double, ByVal wAlpha As Double, ByVal wBeta As Double)
        MyBase.New(ds, l1, l2, height, alfa1, alfa2, beta, mirrored, barType)
        _l3 = l3
        _wAlpha = wAlpha
        _wBeta = wBeta
        ' --------------------------------------------------------------------
        ' Ohne weitere Änderungen
        ' --------------------------------------------------------------------
    End Sub
    ' Properties
    Public ReadOnly Property l3 As Double Implements IShearReinforcementW.l3
        Get
            Return _l3
        End Get
    End Property
    Public ReadOnly Property wAlpha As Double Implements IShearReinforcementW.wAlpha
        Get
            Return _wAlpha
        End Get
    End Property
    Public ReadOnly Property wBeta As Double Implements IShearReinforcementW.wBeta
        Get
            Return _wBeta
        End Get
    End Property
End Class
