''' <summary>
''' Rounding, interpolation and number-formatting helpers that work on Double values. The rounding
''' families scale by 10^digits, round or truncate, then scale back, so a negative digits value
''' works on tens, hundreds and so on. Each generic (Of T) overload calls its Double twin, boxes the
''' result and converts it to T. The CommonFactor functions divide by the factor, round the quotient
''' with Math.Round or with this class's RoundDown or RoundUp, then multiply back. FormatString
''' picks a format pattern from the value's decimal magnitude.
''' </summary>
Public Class MathPlus
    Public Shared Function RoundUp(value As Double) As Double
        Return RoundUp(value, 0)
    End Function
    Public Shared Function RoundUp(value As Double, digits As Integer) As Double

        Dim tmpValue As Double = value
        tmpValue *= System.Math.Pow(10, digits)

        ' Only a scaled fraction above 0.0001 bumps the value to the next whole unit. For example,
        ' RoundUp(2.341, 2) scales to 234.1, becomes 235 and returns 2.35, while 2.0000001 stays
        ' 2.
        If (tmpValue - System.Math.Truncate(tmpValue) > 0.0001) Then
            tmpValue = System.Math.Truncate(tmpValue) + 1
        End If
        ' Dividing back can leave binary noise, which this Round trims. With negative digits Max
        ' gives 0 decimals, so RoundUp(123, -1) goes 12.3 → 13 → 130.
        Return System.Math.Round(tmpValue / System.Math.Pow(10, digits), System.Math.Max(0, digits))
    End Function
    Public Shared Function RoundUp(Of T)(value As Double) As T
        Return RoundUp(Of T)(value, 0)
    End Function
    Public Shared Function RoundUp(Of T)(value As Double, digits As Integer) As T
        Return CType(CObj(RoundUp(value, digits)), T)
    End Function
    Public Shared Function RoundDown(value As Double) As Double
        Return RoundDown(value, 0)
    End Function
    Public Shared Function RoundDown(value As Double, digits As Integer) As Double

        ' Truncation moves toward zero. RoundDown(2.349, 2) goes 234.9 → 234 → 2.34, and -2.349
        ' gives -2.34.
        Return System.Math.Round((System.Math.Truncate(value * System.Math.Pow(10, digits)) / System.Math.Pow(10, digits)), System.Math.Max(0, digits))
    End Function
    Public Shared Function RoundDown(Of T)(value As Double) As T
        Return RoundDown(Of T)(value, 0)
    End Function
    Public Shared Function RoundDown(Of T)(value As Double, digits As Integer) As T
        Return CType(CObj(RoundDown(value, digits)), T)
    End Function
    Public Shared Function Round(value As Double) As Double
        Return Round(value, 0)
    End Function
    Public Shared Function Round(value As Double, digits As Integer) As Double

        ' Math.Round without a mode rounds midpoints to even, in both branches. For example,
        ' Round(1250, -2) scales to 12.5, rounds to 12 and returns 1200.
        If digits >= 0 Then
            Return System.Math.Round(value, digits)
        Else
            Return System.Math.Round(System.Math.Round(value * (System.Math.Pow(10, digits))) / System.Math.Pow(10, digits), 0)
        End If
    End Function
    Public Shared Function Round(value As Double, digits As Integer, mode As MidpointRounding) As Double

        If digits >= 0 Then
            Return System.Math.Round(value, digits, mode)
        Else
            ' Same scaling as the two-argument Round, but the caller's MidpointRounding decides
            ' ties, so AwayFromZero turns Round(1250, -2) into 1300.
            Return System.Math.Round(System.Math.Round(value * (System.Math.Pow(10, digits)), mode) / System.Math.Pow(10, digits), 0)
        End If
    End Function
    Public Shared Function Round(Of T)(value As Double) As T
        Return Round(Of T)(value, 0)
    End Function
    Public Shared Function Round(Of T)(value As Double, digits As Integer) As T
        Return CType(CObj(Round(value, digits)), T)
    End Function
    Public Shared Function Interpolation(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, Y2 As Double, X As Double) As Double

        ' A vertical span (X1 = X2) returns 0 rather than dividing by zero. Otherwise the result
        ' follows the straight line through both points, so (0,0)-(10,100) at X = 2.5 gives 25,
        ' and an X outside the span extrapolates.
        If X2 - X1 <> 0 Then
            Interpolation = (Y2 - Y1) * (X - X1) / (X2 - X1) + Y1
        Else
            Interpolation = 0
        End If

    End Function
    Public Shared Function FormatString(value As Double) As String
        Return FormatString(value, 3)
    End Function
    Public Shared Function FormatString(value As Double, mainDigits As Integer) As String
        Return MathPlus.FormatString(value, mainDigits, 0)
    End Function
    Public Shared Function FormatString(value As Double, mainDigits As Integer, decimalDigits As Integer) As String

        If Double.IsNaN(value) Or Double.IsInfinity(value) Then Return value.ToString
        If value = 0 Then Return "0"

        ' Dec is the decimal exponent of the leading digit: 1234.5 → 3, 0.01234 → -2.
        Dim Dec As Integer = System.Math.Floor(System.Math.Log10(System.Math.Abs(value)))
        ' Digi is how many decimals are needed to show mainDigits significant digits, but never
        ' fewer than decimalDigits. For example, 0.01234 with 3 and 0 gives Digi 4, format
        ' "0.####" and text "0.0123", while 1234.5 gives Digi 0 and format "0".
        Dim Digi As Integer = System.Math.Max((mainDigits - Dec - 1), decimalDigits)

        Dim fmt As String = "0"
        If Digi > 0 Then
            fmt &= "."
            ' The first decimalDigits places are always printed ("0"), and the rest up to Digi are
            ' dropped when zero ("#").
            For i As Integer = 1 To decimalDigits
                fmt &= "0"
            Next
            For i As Integer = (decimalDigits + 1) To Digi
                fmt &= "#"
            Next
        End If

        Return value.ToString(fmt)

    End Function
    Public Shared Function RoundCommonFactor(Of T)(value As Double, lastNumberFactor As Integer) As T
        ' Rounds to the nearest multiple of the factor. For example, 1234 with factor 50 goes
        ' 24.68 → 25 → 1250. RoundDownCommonFactor gives 1200 and RoundUpCommonFactor gives 1250.
        Return CType(CObj(System.Math.Round(value / lastNumberFactor) * lastNumberFactor), T)
    End Function
    Public Shared Function RoundDownCommonFactor(Of T)(value As Double, lastNumberFactor As Integer) As T
        Return CType(CObj(MathPlus.RoundDown(value / lastNumberFactor) * lastNumberFactor), T)
    End Function
    Public Shared Function RoundUpCommonFactor(Of T)(value As Double, lastNumberFactor As Integer) As T
        Return CType(CObj(MathPlus.RoundUp(value / lastNumberFactor) * lastNumberFactor), T)
    End Function
End Class
