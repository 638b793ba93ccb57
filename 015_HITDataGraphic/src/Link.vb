' Holds one link bar: its diameter, length, height, and a dxPoint built from the given dx and y.
' All values are fixed at construction.
Imports HIT.Contract

Public Class Link
    Implements ILink
    Private _ds As Double
    Private _l As Double
    Private _dxPoints As IdxPoint
    Private _height As Double
    Sub New(ByVal ds As Double, ByVal l As Double, ByVal height As Double, ByVal dx As Double, ByVal y As Double)
        _ds = ds
        _l = l
        _height = height
        _dxPoints = New dxPoint(dx, y)
    End Sub
    ''' <summary>
    ''' Bending diameter, computed on each read as five times the bar diameter; for example, ds 12
    ''' gives 60.
    ''' </summary>
    Public ReadOnly Property dBR As Double Implements ILink.dBR
        Get
            Return 5 * _ds
        End Get
    End Property

    Public ReadOnly Property ds As Double Implements ILink.ds
        Get
            Return _ds
        End Get
    End Property

    Public ReadOnly Property dxPoint As IdxPoint Implements ILink.dxPoint
        Get
            Return _dxPoints
        End Get
    End Property

    Public ReadOnly Property height As Double Implements ILink.height
        Get
            Return _height
        End Get
    End Property

    Public ReadOnly Property l As Double Implements ILink.l
        Get
            Return _l
        End Get
    End Property

End Class
