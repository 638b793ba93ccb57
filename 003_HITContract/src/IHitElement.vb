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
''' IValidationKernel.ValidateCuttingVariant checks lists of these as one cutting variant: the
''' pieces a laying section is cut into (019 CutOptElement and its kinds).
''' </summary>
Public Interface ICuttingElement

    Property Length As Double
    Property LoadFactor As Double
    Property Direction As String
    ReadOnly Property ElementType As ECuttingElementType

End Interface
