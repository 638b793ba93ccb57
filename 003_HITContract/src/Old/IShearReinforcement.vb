' Declares the earlier shear reinforcement hierarchy in the Old namespace. A base with a mirror
' flag and a bar type is extended by a standard shape that adds scalar dimensions and angles.
' Three variants extend the standard shape, and shapes are grouped into lists, and those lists
' into a list of lists, as graphic items.
Imports SellaVia
Imports SellaVia.Data
Imports System.ComponentModel

Namespace Old
    ''' <summary>
    ''' Ergebnis/Report-Element
    ''' </summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Interface IShearReinforcement
        ReadOnly Property mirrored As Boolean
        ReadOnly Property BarType As Integer
    End Interface

    Public Interface IShearReinforcementALD
        Inherits IShearReinforcementStandard

        ReadOnly Property ArcDiameter As Double '-> Standard.height
        ReadOnly Property EndLength As Double   '-> Standard.Länge

    End Interface

    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Interface IShearReinforcementW
        Inherits IShearReinforcementStandard

        ReadOnly Property l3 As Double
        ReadOnly Property wAlpha As Double
        ReadOnly Property wBeta As Double

    End Interface

    ''' <summary>
    ''' Repeats the three members of IShearReinforcementW instead of inheriting it, so an IQS6Typ1
    ''' is not an IShearReinforcementW and code typed for W shapes will not accept it.
    ''' </summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Interface IQS6Typ1
        Inherits IShearReinforcementStandard

        ReadOnly Property l3 As Double
        ReadOnly Property wAlpha As Double
        ReadOnly Property wBeta As Double
        ReadOnly Property lh As Double
    End Interface

    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Interface IShearReinforcementStandard
        Inherits IShearReinforcement

        ReadOnly Property ds As Double
        ReadOnly Property l As Double
        ReadOnly Property lm As Double
        ReadOnly Property l1 As Double
        ReadOnly Property l2 As Double
        ReadOnly Property Alfa1 As Double
        ReadOnly Property Alfa2 As Double
        ReadOnly Property Beta As Double
        ReadOnly Property height As Double
        ReadOnly Property dBR As Double
    End Interface

    ''' <summary>
    ''' Each list pairs its shapes with one dxPoint shared by all of them, and IShearReinforcements
    ''' nests these lists one level deeper.
    ''' </summary>
    Public Interface IShearReinforcementList
        Inherits IGraphicItem

        ''' <summary>
        ''' Typed as IShearReinforcementStandard, so an object implementing only the base
        ''' IShearReinforcement cannot be stored here.
        ''' </summary>
        ReadOnly Property ShearList As List(Of IShearReinforcementStandard)
        ReadOnly Property dxPoint As IdxPoint
    End Interface

    Public Interface IShearReinforcements
        Inherits IGraphicItem


        ReadOnly Property ShearList As List(Of IShearReinforcementList)


    End Interface

End Namespace
