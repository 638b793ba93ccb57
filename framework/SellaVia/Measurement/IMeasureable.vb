Namespace Measurement

    ''' <summary>
    ''' A quantity read and written through the symbol of one of its units.
    ''' </summary>
    Public Interface IMeasureable
        Property Value(symbol As String) As Double
        Function GetValue(symbol As String) As Double
        Sub SetValue(symbol As String, value As Double)
    End Interface

End Namespace
