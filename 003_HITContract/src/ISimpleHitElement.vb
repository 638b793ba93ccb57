' Declares a minimal element: a span from xStart to xEnd plus a type string, on top of
' IDataXMLValues.
Imports SellaVia.Common
Imports SellaVia.Data

Public Interface ISimpleHitElement
    Inherits IDataXMLValues


    Property xStart As Double                           'X-Koordinates (Anfang/Ende/Mitte)
    Property xEnd As Double                             'X-Koordinates (Anfang/Ende/Mitte)
    Property Type As String                             'Typ/Duo

End Interface
