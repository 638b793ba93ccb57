' Declares a read-only pair of values that a property grid can expand.
Imports SellaVia.Data
Imports System.ComponentModel
Imports SellaVia

<TypeConverter(GetType(ExpandableObjectConverter))>
Public Interface IdxPoint
    ReadOnly Property dx() As Double
    ReadOnly Property y As Double
End Interface
