' Declares a shear reinforcement as a name, a diameter, placement values and an ordered list of
' parts. Each part has the stainless-steel flag from the shared base, and each is either a
' straight piece with length and rotation or an arc with radius and start and end values.
Imports SellaVia
Imports SellaVia.Data
Imports System.ComponentModel

Public Interface IShearReinforcementPart

    ReadOnly Property IsStainlessSteel As Boolean
End Interface

Public Interface IShearReinforcementPartLength
    Inherits IShearReinforcementPart

    ReadOnly Property Length As Double
    ReadOnly Property Rotation As Double

End Interface

Public Interface IShearReinforcementPartArc
    Inherits IShearReinforcementPart

    ReadOnly Property Mx As Double
    ReadOnly Property My As Double
    ReadOnly Property ArcStart As Double
    ReadOnly Property ArcEnd As Double
    ReadOnly Property Radius As Double

End Interface

Public Interface IShearReinforcement

    ReadOnly Property Name As String
    ReadOnly Property Diameter As Double
    ''' <summary>
    ''' The list holds the base type, so consumers must test each entry for
    ''' IShearReinforcementPartLength or IShearReinforcementPartArc to read its geometry.
    ''' </summary>
    ReadOnly Property Part As IList(Of IShearReinforcementPart)

    ReadOnly Property dX As Double
    ReadOnly Property dY As Double

    ReadOnly Property StartX As Double
    ReadOnly Property StartY As Double
    ReadOnly Property OffsetX As Double
    ReadOnly Property OffsetY As Double


    ReadOnly Property Mirrored As Boolean

End Interface
