' Pairs a geometric start/end range with a finite-element start/end range and a 2D offset, all
' fixed by the constructors and exposed read-only. The single-range constructors put one
' StartEndValue object into both Geo and Fem.
Imports System.Drawing

<Serializable()>
Public Class GeoFEMSynchronization
    Private _Geo As StartEndValue
    ReadOnly Property Geo As StartEndValue
        Get
            Return _Geo
        End Get
    End Property

    Private _Fem As StartEndValue
    ReadOnly Property Fem As StartEndValue
        Get
            Return _Fem
        End Get
    End Property

    ''' <summary>
    ''' Stays at (0, 0) when a constructor without an offset argument is used.
    ''' </summary>
    Private _OffSet As PointF = New PointF(0.0F, 0.0F)
    ReadOnly Property OffSet As PointF
        Get
            Return _OffSet
        End Get
    End Property

    Public Sub New(geoStartEnd As StartEndValue, femStartEnd As StartEndValue)
        _Geo = geoStartEnd
        _Fem = femStartEnd
    End Sub

    ''' <summary>
    ''' Geo and Fem refer to the same mutable StartEndValue, so setting xStart or xEnd through one
    ''' also changes the other.
    ''' </summary>
    Public Sub New(startEnd As StartEndValue)
        _Geo = startEnd
        _Fem = startEnd
    End Sub

    Public Sub New(geoStartEnd As StartEndValue, femStartEnd As StartEndValue, offset As PointF)
        _Geo = geoStartEnd
        _Fem = femStartEnd
        _OffSet = offset
    End Sub

    Public Sub New(startEnd As StartEndValue, offset As PointF)
        _Geo = startEnd
        _Fem = startEnd
        _OffSet = offset
    End Sub
End Class
