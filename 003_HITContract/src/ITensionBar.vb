' Declares a tension bar as a graphic item built from parts and placed by a plan delta, a cut
' start and a cut offset. It also declares a collection that adds bars either through the older
' numeric signature or by name with coordinates.
Imports SellaVia.Data
Imports SellaVia
Imports System.ComponentModel

<TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))>
Public Interface ITensionBar
    Inherits IGraphicItem

    <Obsolete>
    ReadOnly Property ds As Double                              'Durchmesser
    <Obsolete>
    ReadOnly Property l As Double                               'Länge
    <Obsolete>
    ReadOnly Property dxPoint As IdxPoint
    ReadOnly Property PlanDelta As IdxPoint
    ReadOnly Property CutStart As IdxPoint                       'Unterkante Schnitt
    ReadOnly Property CutOffset As IdxPoint                     'Versatz für Schnitt

    <Obsolete>
    ReadOnly Property BarType As Integer
    ReadOnly Property Part As IList(Of ITensionBarPart)

    ''' <summary>
    ''' Returns both results through ByRef parameters, so callers must pass variables for length and
    ''' greatest diameter.
    ''' </summary>
    Sub GetBounds(ByRef length As Double, ByRef greatestDiameter As Double)
    Function GetGreatestLengthDiameter() As Double

End Interface

<TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))>
Public Interface ITensionBars
    Inherits IGraphicItem

    ReadOnly Property BarList As ITensionBarList

    <Obsolete>
    Sub Add(ds As Double, l As Double, dx As Double, y As Double, barType As Integer)
    ''' <summary>
    ''' Takes each point as separate X and Y values in the order cut offset, cut start, plan delta,
    ''' which differs from the order of the properties above.
    ''' </summary>
    Sub Add(name As String, cutOffsetX As Double, cutOffsetY As Double, cutStartX As Double, cutStartY As Double, planDeltaX As Double, planDeltaY As Double)

End Interface
