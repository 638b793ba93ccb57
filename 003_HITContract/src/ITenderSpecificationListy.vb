' Extends the parts-list contracts for tender specifications. The list exposes its single
' positions, and both sum and single positions carry their tender text as a list of strings.
Imports SellaVia.Common
Imports SellaVia.Common.Maths

Public Interface ITenderSpecificationListy
    Inherits IPartsListy

    '******************************************************************************************************************
    ReadOnly Property SpecificationList As List(Of ITenderSpecificationSinglePosition)
End Interface

''' <summary>
''' Sum positions cannot be reached through SpecificationList, which is typed to hold single
''' positions only.
''' </summary>
Public Interface ITenderSpecificationSumPositions
    Inherits IPartsListSumOfPositions

    ReadOnly Property TenderTextList As List(Of String)
End Interface

Public Interface ITenderSpecificationSinglePosition
    Inherits IPartsListSinglePositions


    'TenderTextList -> Liste der einzelnen Textabschnitte == Die einzelnen Textsteine
    ReadOnly Property TenderTextList As List(Of String)

End Interface
