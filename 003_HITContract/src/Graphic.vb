''' <summary>A drawable part of an element's graphic (bars, anchors, foam, ...).</summary>
Public Interface IGraphicItem
End Interface

''' <summary>What a graphic element shows: the element, or only its type name.</summary>
Public Interface IBaseInfo
    ReadOnly Property Type As String
    ReadOnly Property Element As IHitElement
End Interface

''' <summary>The graphic of one element type: its base info and the parts to draw.</summary>
Public Interface IGraphicElement
    ReadOnly Property BaseInfo As IBaseInfo
    ReadOnly Property Items As List(Of IGraphicItem)
End Interface

''' <summary>Builds the graphic elements of one element kind T from a type name.</summary>
Public Interface IGraphicElementFactory(Of T As IHitElement)
    Function IsCorrectTypeString(type As String) As Boolean
    Function Create(type As String, serviceProvider As IServiceProvider) As IGraphicElement
    Function Create(element As T, serviceProvider As IServiceProvider) As IGraphicElement
End Interface

Public Interface ITensionBarList
    Inherits IList(Of ITensionBar), IGraphicItem
End Interface

''' <summary>The shear reinforcement bars of an element graphic.</summary>
Public Interface IShearReinforcementList
    Inherits IList(Of IShearReinforcement), IGraphicItem
End Interface

Public Interface IAnchor
    ReadOnly Property d1 As Double
    ReadOnly Property d2 As Double
    ReadOnly Property l As Double
    ReadOnly Property t1 As Double
    ReadOnly Property t2 As Double
End Interface

Public Interface IAnchors
    Inherits IGraphicItem

    ReadOnly Property Anchor As IAnchor
    ReadOnly Property dxPoint As List(Of IdxPoint)

End Interface

Public Interface IDSL
    ReadOnly Property dxPoint As IdxPoint
    ReadOnly Property length As Double
    ReadOnly Property Mirrored As Boolean
End Interface

Public Interface IDSLs
    Inherits IGraphicItem

    ReadOnly Property DLSList As List(Of IDSL)

End Interface

Public Interface ILink
    ReadOnly Property dBR As Double
    ReadOnly Property ds As Double
    ReadOnly Property dxPoint As IdxPoint
    ReadOnly Property height As Double
    ReadOnly Property l As Double
End Interface

Public Interface ILinks
    Inherits IGraphicItem

    ReadOnly Property StirrupList As List(Of ILink)

End Interface

Public Interface IPolystyrolFoam
    Inherits IGraphicItem

    ReadOnly Property Height As Double
    ReadOnly Property Length As Double
    ReadOnly Property Width As Double

End Interface

''' <summary>The tool tip of a 3D element: a header line and name/value rows.</summary>
Public Class ToolTipInfo
    Public Property Header As String
    Public ReadOnly Property Entries As New List(Of ToolTipEntry)
End Class

Public Class ToolTipEntry
    Public Property Name As String
    Public Property Value As String
End Class
