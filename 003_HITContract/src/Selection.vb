''' <summary>Holds the laying sections a selection command works on.</summary>
Public Interface ISelectionStore
    Property LayingSectionList As List(Of ILayingSection)
End Interface

''' <summary>One step of the element selection, run on the stored laying sections.</summary>
Public Interface IHitSelectionCommand
    Inherits ISelectionStore
    Sub execute()
End Interface
