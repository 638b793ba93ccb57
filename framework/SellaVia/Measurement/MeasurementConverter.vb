Imports System.Runtime.InteropServices

Namespace Measurement

    ''' <summary>
    ''' Reads numbers typed for a unit: a plain number is taken in that unit, a number followed by
    ''' the symbol of another unit of the same quantity is converted into it.
    ''' </summary>
    Public NotInheritable Class MeasurementConverter

        Private Sub New()
        End Sub

        ''' <summary>False (and value 0) for text that is not a number with an optional symbol of unit's quantity.</summary>
        Public Shared Function TryParse(text As String, unit As MeasurementUnit, <Out> ByRef value As Double) As Boolean
            Dim number As Double
            Dim found As MeasurementUnit = Nothing
            value = 0
            If unit Is Nothing OrElse Not MeasurementBase.TryParseText(text, unit.Siblings(), True, number, found) Then Return False
            value = If(found Is Nothing, number, MeasurementBase.InUnit(number * found.Factor, unit))
            Return True
        End Function

        ''' <summary>As TryParse, but throws a FormatException for text it cannot read.</summary>
        Public Shared Function Parse(text As String, unit As MeasurementUnit) As Double
            Dim value As Double
            If Not TryParse(text, unit, value) Then
                Throw New FormatException(String.Format("'{0}' is not a value in {1}.", text, unit))
            End If
            Return value
        End Function
    End Class

End Namespace
