''' <summary>
''' Supplies a list of laying sections plus a pre-camber value.
''' </summary>
Public Interface ICaseSelection
    Function GetLayingSelectionList() As List(Of HIT.Contract.ILayingSection)
    Function GetPreCamber() As Double
End Interface
