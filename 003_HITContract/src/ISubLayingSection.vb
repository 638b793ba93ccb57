' Declares a sub-section spanning xStart to xEnd with its strategies, selection status and static
' forces, which a property grid can expand.
Imports System.ComponentModel
Imports SellaVia.Common
Imports SellaVia.Data

<TypeConverter(GetType(ExpandableObjectConverter))>
Public Interface ISubLayingSection
    ReadOnly Property LayingStrategyList As List(Of ILayingSectionStrategy)
    Property Status As ISelectionStatus
    Property StaticForces As IStaticForces
    Property xStart As Double
    Property xEnd As Double
End Interface
