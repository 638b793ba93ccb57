''' <summary>
''' One interval along an axis, from StartArea to EndArea, tagged with the index of the part it was
''' built from.
''' </summary>
Public Class Area
    Public Property StartArea As Double
    Public Property EndArea As Double
    Public Property PartIndex As Integer

End Class
