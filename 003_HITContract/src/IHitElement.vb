Imports System.Drawing
Imports System.ComponentModel
Imports SellaVia.Data
Imports SellaVia.Common
Imports SellaVia

''' <summary>
''' Analysieren, wie verfügbar bzw. notwendig
''' </summary>
<TypeConverter(GetType(ExpandableObjectConverter))>
Public Interface ITVBaseElement
    Inherits IDataXMLValues, IComparable(Of ITVBaseElement), ICloneable

    ''' <summary>
    ''' Clone from ICloneable returns Object, so a copy must be cast back to the element type.
    ''' </summary>
    Property TId As Integer

End Interface

''' <summary>
''' Ziel/Member/Element-bezogene Eigenschaften (Enthält auch Rechenwerte)
''' </summary>
Public Interface IDuo
    Inherits ITVBaseElement

    ''' <summary>
    ''' Both ends are set separately. The contract does not enforce xStart &lt;= xEnd.
    ''' </summary>
    Property xStart As Double                           'X-Koordinates (Anfang/Ende/Mitte)
    Property xEnd As Double                             'X-Koordinates (Anfang/Ende/Mitte)
    ReadOnly Property xMdl As Double                    'Mittelpunkt

End Interface

''' <summary>
''' Mindest-Stabelemente
''' </summary>
Public Interface ITVElement
    Inherits IDuo

    Property Type As String                             'Typ/Duo
    ReadOnly Property Status As ISelectionStatus        'Gemerktes Status (für Selektionsvergleich)

End Interface

''' <summary>
''' IValidationKernel.ValidateCuttingVariant checks lists of these as one cutting variant.
''' </summary>
Public Interface ICuttingElement
    Inherits IHitElement
    'kein Vererben, da das gecuttete Element nur mit Einschränkung "eine Art von" ist

    'Bezug zu einem Element == im Grunde eine Art ID, da ein Cuttingelement keine Statik besitzt
    Property TraverseID As String

    'Verknüpfung eines Schnittelementes an sich - Bereitstellung des "anderen" Elementes
    ReadOnly Property EndElement As ICuttingElement


End Interface
