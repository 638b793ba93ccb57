''' <summary>The allowed range of an input value for a design code and geometry case.</summary>
Public Interface IValidatingValues
    ''' <summary>Sets min and max to the range of the property; leaves them as they are when the file holds no range for it.</summary>
    Sub GetRange(Of T)(propertyName As String, designCode As String, geometryCase As String, ByRef min As T, ByRef max As T)
End Interface
