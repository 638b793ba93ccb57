Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports SellaVia.Measurement
Imports HIT.Contract

''' <summary>
''' A Hit2Element placed at a corner with a z rotation fixed at construction. The overlap
''' defaults to 50 mm on both axes.
''' </summary>
Public Class Hit2CornerElement
    Inherits Hit2Element
    Implements IHit2CornerElement
#Region "ctor"

    Public Sub New(rotation As Degree)
        ' The ReadOnly property's 0 degree initializer runs first and is then overwritten
        ' here. This is the only place Rotation is set.
        _Rotation = rotation
    End Sub

#End Region

#Region "implements IHit2CornerElement"
    ''' <summary>
    ''' Gets the x value to overlap the corner elements
    ''' </summary>
    <DataMember>
    Public ReadOnly Property OverlapX As Linear = Linear.Create(50, Linear.mm) Implements IHit2CornerElement.OverlapX

    ''' <summary>
    ''' Gets the y value to overlap the corner elements
    ''' </summary>
    <DataMember>
    Public ReadOnly Property OverlapY As Linear = Linear.Create(50, Linear.mm) Implements IHit2CornerElement.OverlapY

    ''' <summary>
    ''' Gets the rotation z angle of the corner element
    ''' </summary>
    <DataMember>
    Public ReadOnly Property Rotation As Degree = Degree.Create(0, Degree.DEG) Implements IHit2CornerElement.Rotation

#End Region

End Class
