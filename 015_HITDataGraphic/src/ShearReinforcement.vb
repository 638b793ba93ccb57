' Holds one shear-reinforcement bar as read from a data row: name, diameter, dx/dy, offsets, start
' point, mirroring, and its list of parts. The constructor fixes every value except Part, which
' ShearReinforcementFactory assigns right after construction.
Imports HIT.Contract

Public Class ShearReinforcement
    Implements IShearReinforcement

    Private m_name As String = String.Empty
    Private m_diameter As Double = 0
    ''' <summary>
    ''' Stays Nothing until Part is set; the factory sets it to a read-only list of parts.
    ''' </summary>
    Private m_parts As IList(Of IShearReinforcementPart) = Nothing
    Private m_dx As Double
    Private m_dy As Double
    Private m_offsetX As Double
    Private m_offsetY As Double
    Private m_startX As Double
    Private m_startY As Double
    ''' <summary>
    ''' For mirrored rows the factory does not apply its extra Y offset before constructing.
    ''' </summary>
    Private m_mirrored As Boolean = False

    Sub New(ByVal name As String, _
            ByVal diameter As Double, _
            ByVal dx As Double, _
            ByVal dy As Double, _
            ByVal offsetX As Double, _
            ByVal offsetY As Double, _
            ByVal startX As Double, _
            ByVal startY As Double, _
            ByVal mirrored As Boolean)
        m_name = name
        m_diameter = diameter
        m_dx = dx
        m_dy = dy
        m_offsetX = offsetX
        m_offsetY = offsetY
        m_startX = startX
        m_startY = startY
        m_mirrored = mirrored
    End Sub

    Public ReadOnly Property Diameter As Double Implements IShearReinforcement.Diameter
        Get
            Return m_diameter
        End Get
    End Property

    Public ReadOnly Property dX As Double Implements IShearReinforcement.dX
        Get
            Return m_dx
        End Get
    End Property

    Public ReadOnly Property dY As Double Implements IShearReinforcement.dY
        Get
            Return m_dy
        End Get
    End Property

    Public ReadOnly Property Name As String Implements IShearReinforcement.Name
        Get
            Return m_name
        End Get
    End Property

    Public ReadOnly Property OffsetX As Double Implements IShearReinforcement.OffsetX
        Get
            Return m_offsetX
        End Get
    End Property

    Public ReadOnly Property OffsetY As Double Implements IShearReinforcement.OffsetY
        Get
            Return m_offsetY
        End Get
    End Property

    ''' <summary>
    ''' Explicit interface member that forwards to the public Part property. Interface callers see
    ''' the same list but have no setter.
    ''' </summary>
    Private ReadOnly Property IShearReinforcement_Part As System.Collections.Generic.IList(Of IShearReinforcementPart) Implements IShearReinforcement.Part
        Get
            Return Part
        End Get
    End Property

    Public ReadOnly Property StartX As Double Implements IShearReinforcement.StartX
        Get
            Return m_startX
        End Get
    End Property

    Public ReadOnly Property StartY As Double Implements IShearReinforcement.StartY
        Get
            Return m_startY
        End Get
    End Property

    Public ReadOnly Property Mirrored As Boolean Implements IShearReinforcement.Mirrored
        Get
            Return m_mirrored
        End Get
    End Property

    ''' <summary>
    ''' Can only be set through the concrete type. The factory uses the setter to attach the parts
    ''' it looked up by the row's ID.
    ''' </summary>
    Public Property Part As IList(Of IShearReinforcementPart)
        Get
            Return m_parts
        End Get
        Set(value As IList(Of IShearReinforcementPart))
            m_parts = value
        End Set
    End Property
End Class
