Imports System.Drawing
Imports System.Xml
Imports SellaVia.Common
Imports SellaVia.Measurement

''' <summary>Whether a selection found a solution.</summary>
Public Interface ISelectionStatus
    ReadOnly Property OK As Boolean
    Sub SetOK(ok As Boolean)
End Interface

''' <summary>Extra data a selection strategy attaches to a laying section.</summary>
Public Interface ILayingSectionToken
End Interface

''' <summary>A stretch of a laying section with its own elements and token.</summary>
Public Interface ILayingSectionSegment
    Property xStart As Double
    Property xEnd As Double
    ReadOnly Property Length As Double
    ReadOnly Property ElementList As List(Of ISelectableHitElement)
    ReadOnly Property SumElementList As List(Of IHitSumElements)
    Property Token As ILayingSectionToken
End Interface

''' <summary>A token that splits a laying section into segments.</summary>
Public Interface ILayingSectionSegmentListToken
    Inherits ILayingSectionToken, IEnumerable(Of ILayingSectionSegment)
End Interface

''' <summary>The reduction factors of the NL design code for a laying section.</summary>
Public Interface ILayingSectionNLToken
    Inherits ILayingSectionToken

    ReadOnly Property TensionBarCounterList As Dictionary(Of String, Integer)
    ReadOnly Property ShearforceCounterList As Dictionary(Of String, Integer)
    ReadOnly Property AnchorCount As Integer
    ReadOnly Property redAnchor As Double
    ReadOnly Property redShearforceBar As Double
    ReadOnly Property redTensionBar As Double
    ReadOnly Property redV As Double
    ReadOnly Property redM As Double
    Sub SetAnchorCount(count As Integer)
    Sub SetRedAnchor(value As Double)
    Sub SetRedShearforceBar(value As Double)
    Sub SetRedTensionBar(value As Double)
    Sub SetRedM(value As Double)
    Sub SetRedV(value As Double)

End Interface

''' <summary>The NL HIT2 proof of a laying section segment.</summary>
Public Interface ILayingSectionNLHIT2Token
    Inherits ILayingSectionToken

    Property MainType As String
    Property TensionBarCount As Integer
    Property ShearBarCount As Integer
    Property CSBCount As Integer
    Property CSB_n As Integer
    Property CSB_p As Integer
    Property Beta As Double
    ReadOnly Property IsSuccessful As Boolean
    ReadOnly Property dsTB As Linear
    ReadOnly Property dsSB As Linear
    ReadOnly Property AsTreq As Surface
    ReadOnly Property AsTreq_n As Surface
    ReadOnly Property AsTprov As Surface
    ReadOnly Property AsTprov_n As Surface
    ReadOnly Property AsSreq As Surface
    ReadOnly Property AsSreq_n As Surface
    ReadOnly Property AsSprov As Surface
    ReadOnly Property AsSprov_n As Surface
    ReadOnly Property MEd As PointMoment
    ReadOnly Property MEd_n As PointMoment
    ReadOnly Property MRd As PointMoment
    ReadOnly Property MRd_n As PointMoment
    ReadOnly Property VEd As Pointload
    ReadOnly Property VEd_n As Pointload
    ReadOnly Property VRd As Pointload
    ReadOnly Property VRd_n As Pointload
    ReadOnly Property FcEd As Pointload
    ReadOnly Property FcEd_n As Pointload
    ReadOnly Property FcRd As Pointload
    ReadOnly Property FcRd_n As Pointload

End Interface

''' <summary>Extra data attached to an element when it is added to a laying section.</summary>
Public Interface IHitElementAddToken
End Interface

Public Interface IHitElementAddTokenNL
    Inherits IHitElementAddToken

    Property allow_redMplus As Double
    Property allow_redMminus As Double
    Property allow_redVplus As Double
    Property allow_redVminus As Double
    Property Mk As Double
    Property Vk As Double
    Property utiliz_M As Double
    Property utiliz_V As Double

End Interface

''' <summary>Places the elements of one stretch of a laying section.</summary>
Public Interface ILayingSectionStrategy
    Property Direction As String
    Property BearingProperties As IBearingProperties
    ReadOnly Property StaticForces As IStaticForces
    Function GetElementList() As List(Of ISelectableHitElement)
End Interface

''' <summary>A strategy for a bearing that may be a point support.</summary>
Public Interface iBearingLayingSectionStrategy
    ReadOnly Property IsSelectionAsLineSupport As Boolean
    ReadOnly Property SupportLength As Double
End Interface

Public Interface IPointSupportLayingSectionStrategy
    Inherits ILayingSectionStrategy, iBearingLayingSectionStrategy
End Interface

''' <summary>One laying section: a row of elements along a support.</summary>
Public Interface ILayingSection

    Event ElementChanged(sender As Object, e As ElementChangedEventArg)

    ReadOnly Property Direction As String
    ReadOnly Property StartPoint As PointF
    ReadOnly Property EndPoint As PointF
    ReadOnly Property Length As Double
    ReadOnly Property ElementList As List(Of ISelectableHitElement)
    ReadOnly Property SumElementList As List(Of IHitSumElements)
    ReadOnly Property SubLayingSectionList As List(Of ISubLayingSection)
    ReadOnly Property Status As ISelectionStatus
    Property Token As ILayingSectionToken

    Function Clone() As ILayingSection
    Function getAsSimple() As ISimpleLayingSection

End Interface

''' <summary>The element selection of the current position.</summary>
Public Interface IHitSelection
    Inherits IService

    Event ElementChanged(sender As Object, e As ElementChangedEventArg)

    ReadOnly Property Status As ISelectionStatus
    ReadOnly Property LayingSelectionList As List(Of ILayingSection)
    ReadOnly Property PosElementList As List(Of IHitSumElements)
    ReadOnly Property PreCamber As Double

    Sub Start()
    Sub Clear()
    Function GetHIT2CuttingVariants(areaLength As Double, direction As String) As IList(Of IList(Of ICuttingElement))

End Interface

Public Interface IHitObjectFactory
    Inherits IService
End Interface

''' <summary>Rebuilds the selection results of a position from its XML.</summary>
Public Interface IHitSelectionObjectFactory
    Inherits IHitObjectFactory

    Function CreateSumElements(xmlNode As XmlNode) As IHitSumElements
    Function CreatePosElementList(xmlNode As XmlNode) As List(Of IHitSumElements)
    Function CreateLayingSectionList(xmlNode As XmlNode, ByRef automatic As Boolean) As List(Of ISimpleLayingSection)

End Interface
