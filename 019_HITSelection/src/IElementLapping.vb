' Declares a Boolean check over a list of laying sections.
Imports SellaVia.Math

Interface IElementLapping
    Function Check(ByVal layingSelectionList As List(Of Contract.ILayingSection)) As Boolean
End Interface
