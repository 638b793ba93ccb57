Imports System.IO
Imports SellaVia.Measurement

''' <summary>The catalogue data of an element type.</summary>
Public Interface IHitDataElement
End Interface

''' <summary>The catalogue data of a HIT2 element: its bars, dimensions and resistances.</summary>
Public Interface IHit2DataElement
    Inherits IHitDataElement

    ReadOnly Property Prefix As String
    ReadOnly Property MainType As String
    ''' <summary>
    ''' Typed as EInsulatingWidth, as in the HIT2 and HIT2FK argument interfaces, so a requested
    ''' width compares directly with a catalogue element's width.
    ''' </summary>
    ReadOnly Property InsulatingWidth As EInsulatingWidth
    ReadOnly Property Length As Double
    ReadOnly Property Height As Double
    ReadOnly Property Tensionbars As Integer
    ReadOnly Property Shearbars As Integer
    ReadOnly Property CompoundShearBrackets As Integer
    ReadOnly Property TensionbarDiameter As Double
    ReadOnly Property ShearbarDiameter As Double
    ReadOnly Property ConcreteCover As Double
    ReadOnly Property Concrete As String
    ReadOnly Property M1 As Double
    ReadOnly Property M2 As Double
    ReadOnly Property V1 As Double
    ReadOnly Property V2 As Double

End Interface

''' <summary>Finds catalogue elements by name.</summary>
Public Interface IHitDataElementFactory
    ''' <summary>
    ''' Returns the base IHitDataElement, which declares no members, so a caller that needs bars,
    ''' dimensions or resistances casts the result to IHit2DataElement.
    ''' </summary>
    Function GetElement(name As String) As IHitDataElement
End Interface

''' <summary>The arguments an element is looked up with.</summary>
Public Interface IHITDataArguments
End Interface

Public Interface IHITTypeDataArguments
    Inherits IHITDataArguments

    ''' <summary>
    ''' Type is settable, unlike most members of the other argument interfaces, so one arguments
    ''' object can be pointed at another type before the next lookup.
    ''' </summary>
    Property Type As String

End Interface

Public Interface IHIT2DataArguments
    Inherits IHITDataArguments

    ReadOnly Property h As Double
    ReadOnly Property length As Double
    ReadOnly Property nomC As Double
    ReadOnly Property cv As Double
    ReadOnly Property InsulatingWidth As EInsulatingWidth
    ''' <summary>
    ''' Typed as the base IStaticForces, which both IHit2StaticForcesLine and IHit2StaticForcesPoint
    ''' extend, so either kind of forces fits here.
    ''' </summary>
    ReadOnly Property StaticForces As IStaticForces
    ReadOnly Property LoadFactor As Double
    ReadOnly Property BearingProperties As IBearingProperties
    ''' <summary>
    ''' WishElementHIT2Typs is the only settable member of this interface; the other inputs are
    ''' fixed once the object exists.
    ''' </summary>
    Property WishElementHIT2Typs As List(Of String)
    ReadOnly Property MaximumUtilization As Double
    ReadOnly Property IsCorner As Boolean
    ReadOnly Property Direction As String
    ''' <summary>
    ''' ReadOnly only stops the list from being replaced; entries can still be added or removed
    ''' through the returned reference.
    ''' </summary>
    ReadOnly Property ExcludedElementTypes As List(Of String)

End Interface

Public Interface IHIT2FKDataArguments
    Inherits IHITDataArguments

    ReadOnly Property Height As Double
    ReadOnly Property InsulatingWidth As EInsulatingWidth
    ReadOnly Property Length As Double
    ReadOnly Property IsCorner As Boolean
    ReadOnly Property Rotation As Degree

End Interface

''' <summary>The bearing an element sits on: its height offset and the concrete cover.</summary>
Public Interface IBearingProperties
    ''' <summary>
    ''' HeightOffsetType has several member names per value, so compare by value:
    ''' HeightOffsetType.OU = HeightOffsetType.Top is True, as both are 1.
    ''' </summary>
    ReadOnly Property HightOffsetType As HeightOffsetType
    ReadOnly Property HightOffsetWidth As Double
    ReadOnly Property nomC As Double
End Interface

''' <summary>The reinforcement to add on site for an element type.</summary>
Public Interface IBuildingSiteReinforcement
End Interface

''' <summary>A row of the HT resistance table.</summary>
Public Interface IHitHtResistance
    ReadOnly Property ElementName As String
    ''' <summary>
    ''' These values are plain Doubles, while IHTElement declares the same-named HRdParallel,
    ''' HRdPerpendicular and MRd as Pointload and PointMoment.
    ''' </summary>
    ReadOnly Property HRdParallel As Double
    ReadOnly Property HRdPerpendicular As Double
    ReadOnly Property MRd As Double
End Interface

''' <summary>The element catalogue of the current design code.</summary>
Public Interface IHitDataBase
    Inherits SellaVia.Common.IService, System.ComponentModel.INotifyPropertyChanged

    ReadOnly Property CheckSumProvider As ICheckSumProvider
    ReadOnly Property DataElementFactory As IHitDataElementFactory
    Property AllowHIT2 As Boolean
    Property DataBaseHoldOpen As Boolean

    ''' <summary>
    ''' Both lookups take the empty base IHITDataArguments, so any of the three derived argument
    ''' interfaces can be passed to them.
    ''' </summary>
    Function GetElement(args As IHITDataArguments) As IHitElement
    Function GetSelectableElement(args As IHITDataArguments) As ISelectableHitElement
    ''' <summary>
    ''' The four overloads differ by an optional leading typeGroup String and an optional length
    ''' after h, so a seven-argument call binds to the typeGroup form when it starts with a String
    ''' and to the length form when it starts with a Double.
    ''' </summary>
    Function GetSelectableElement(h As Double, m As Double, q As Double, fireRes As String, incTopCover As Integer, incTopCoverConstructive As Integer) As ISelectableHitElement
    Function GetSelectableElement(typeGroup As String, h As Double, m As Double, q As Double, fireRes As String, incTopCover As Integer, incTopCoverConstructive As Integer) As ISelectableHitElement
    Function GetSelectableElement(h As Double, length As Double, m As Double, q As Double, fireRes As String, incTopCover As Integer, incTopCoverConstructive As Integer) As ISelectableHitElement
    Function GetSelectableElement(typeGroup As String, h As Double, length As Double, m As Double, q As Double, fireRes As String, incTopCover As Integer, incTopCoverConstructive As Integer) As ISelectableHitElement
    Function ElementNotationIsMatch(hitType As String) As Boolean
    Function IsHitTypeAvailable(hitType As String) As Boolean
    Function GetBuildingSiteReinforcement(hitType As String) As IBuildingSiteReinforcement
    Function GetPreCamper(element As IHitElement, lk As Double, med As Double) As Double
    ''' <summary>
    ''' The two overloads differ only in the type of cv: GetLk(250, 30) binds to the Integer form
    ''' and GetLk(250, 30.0) to the Double form.
    ''' </summary>
    Function GetLk(slabThickness As Integer, cv As Integer) As Double
    Function GetLk(slabThickness As Integer, cv As Double) As Double
    Function GetDataBaseFileName() As String
    Function GetDataBaseFileInfo(designCodeID As String) As FileInfo
    Sub DataBaseClose()

End Interface
