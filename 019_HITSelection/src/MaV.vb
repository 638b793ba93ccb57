' Holds one moment and shear combination, M with its associated V, together with the moment and
' shear envelopes it belongs to. Callers fill MinMax field by field without New, so it is a value
' type. Mex and Vex therefore hand out copies, and changing an envelope means assigning a whole
' MinMax.
Imports SellaVia.FEM

Public Class MaV
    Private _m As Double
    Private _v As Double
    Private _mMinMax As MinMax
    Private _vMinMax As MinMax

    Public Property M() As Double
        Get
            Return _m
        End Get
        Set(ByVal value As Double)
            _m = value
        End Set
    End Property

    Public Property Mex() As MinMax
        Get
            Return _mMinMax
        End Get
        Set(ByVal value As MinMax)
            _mMinMax = value
        End Set
    End Property

    Public Property V() As Double
        Get
            Return _v
        End Get
        Set(ByVal value As Double)
            _v = value
        End Set
    End Property

    Public Property Vex() As MinMax
        Get
            Return _vMinMax
        End Get
        Set(ByVal value As MinMax)
            _vMinMax = value
        End Set
    End Property

    Public Sub New()
    End Sub

    Public Sub New(ByVal mValue As Double, ByVal vValue As Double, ByVal mexValue As MinMax, ByVal vexValue As MinMax)
        _m = mValue
        _v = vValue
        _mMinMax = mexValue
        _vMinMax = vexValue
    End Sub
End Class
