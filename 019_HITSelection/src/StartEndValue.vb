' Mutable pair of start and end coordinates, both 0.0 unless set. Length is their absolute
' distance, so it does not depend on which value is larger.
Imports System.Runtime.Serialization.Formatters.Binary

<Serializable()>
Public Class StartEndValue
    Private _xStart As Double = 0.0
    Property xStart As Double
        Get
            Return _xStart
        End Get
        Set(value As Double)
            _xStart = value
        End Set
    End Property

    Private _xEnd As Double = 0.0
    Property xEnd As Double
        Get
            Return _xEnd
        End Get
        Set(value As Double)
            _xEnd = value
        End Set
    End Property

    ReadOnly Property length As Double
        Get
            ' For example, xStart 5 and xEnd 2 give Abs(2 − 5) = 3, the same as for 2 and 5.
            Return Math.Abs(_xEnd - _xStart)
        End Get
    End Property

    ''' <summary>
    ''' Leaves both coordinates at 0.0, giving a length of 0.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(xStart As Double, xEnd As Double)
        _xStart = xStart
        _xEnd = xEnd
    End Sub

End Class
