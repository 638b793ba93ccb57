' Declares, in the Old namespace, the earlier tension bar contracts: a bar described by single
' values and a bar type number, and a collection with one Add method.
Imports SellaVia.Data
Imports SellaVia
Imports System.ComponentModel

Namespace Old
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Interface ITensionBar
        Inherits IGraphicItem

        ReadOnly Property ds As Double                            'Durchmesser
        ReadOnly Property l As Double                               'Länge
        ReadOnly Property dxPoint As IdxPoint

        ReadOnly Property BarType As Integer

    End Interface

    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Interface ITensionBars
        Inherits IGraphicItem

        ''' <summary>
        ''' BarList is a plain List of Old.ITensionBar, not the ITensionBarList type that the newer
        ''' collection uses.
        ''' </summary>
        ReadOnly Property BarList As List(Of ITensionBar)

        Sub Add(ds As Double, l As Double, dx As Double, y As Double, barType As Integer)

    End Interface


End Namespace
