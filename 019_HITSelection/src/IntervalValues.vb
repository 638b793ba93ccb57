''' <summary>
''' Holds an index, a position xi and a Min/Max pair; ToString renders all four inside braces.
''' </summary>
Public Class IntervalValues
    Public index As Integer
    Public xi As Double
    Public Min As Double
    Public Max As Double

    Public Overrides Function ToString() As String
        Return "{" + String.Format(" index = {0}, xi = {1}, Min = {2}, Max = {3} ", index, xi, Min, Max) + "}"
    End Function
End Class
