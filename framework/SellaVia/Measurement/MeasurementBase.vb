Imports System.Globalization

Namespace Measurement

    ''' <summary>
    ''' A quantity. It holds its magnitude in the base unit of its kind (ValueSI), so reading it
    ''' in another unit converts and never changes the magnitude.
    ''' </summary>
    <Serializable>
    Public MustInherit Class MeasurementBase
        Implements IMeasureable

        Private _valueSI As Double

        ''' <summary>The value in the base unit (m, kN, kN/m, kNm, kNm/m, kN/m², ...).</summary>
        Public Property ValueSI As Double
            Get
                Return _valueSI
            End Get
            Set(value As Double)
                _valueSI = value
            End Set
        End Property

        ''' <summary>The same as ValueSI.</summary>
        Public Property Value As Double
            Get
                Return _valueSI
            End Get
            Set(value As Double)
                _valueSI = value
            End Set
        End Property

        ''' <summary>The unit of this quantity with the given symbol, or Nothing.</summary>
        Friend MustOverride Function FindUnit(symbol As String) As MeasurementUnit

        Private Function UnitOf(symbol As String) As MeasurementUnit
            Dim unit = FindUnit(symbol)
            If unit Is Nothing Then Throw New ArgumentException(String.Format("Unknown unit '{0}' for {1}.", symbol, Me.GetType().Name), NameOf(symbol))
            Return unit
        End Function

        Public Property Value(symbol As String) As Double Implements IMeasureable.Value
            Get
                Return GetValue(symbol)
            End Get
            Set(value As Double)
                SetValue(symbol, value)
            End Set
        End Property

        Public Function GetValue(symbol As String) As Double Implements IMeasureable.GetValue
            Return InUnit(_valueSI, UnitOf(symbol))
        End Function

        ''' <summary>A base value expressed in unit.</summary>
        Friend Shared Function InUnit(valueInBase As Double, unit As MeasurementUnit) As Double
            Return Clean(valueInBase / unit.Factor)
        End Function

        ''' <summary>A value in unit expressed in the base unit.</summary>
        Friend Shared Function InBase(value As Double, unit As MeasurementUnit) As Double
            Return Clean(value * unit.Factor)
        End Function

        ''' <summary>
        ''' Rounds a converted value to 15 significant digits, so 250 mm is 0.25 m and not
        ''' 0.25000000000000006; very small, very large and non-finite values stay as they are.
        ''' </summary>
        Private Shared Function Clean(value As Double) As Double
            Dim magnitude = System.Math.Abs(value)
            If magnitude < 0.000001 OrElse magnitude > 1.0E+15 OrElse Double.IsNaN(value) Then Return value
            Return CDbl(CDec(value))
        End Function

        Public Sub SetValue(symbol As String, value As Double) Implements IMeasureable.SetValue
            _valueSI = InBase(value, UnitOf(symbol))
        End Sub

        ''' <summary>The value in the base unit followed by its symbol, e.g. "0.25 m".</summary>
        Public Overrides Function ToString() As String
            Dim baseUnit = FindBaseUnit()
            If baseUnit Is Nothing Then Return _valueSI.ToString(CultureInfo.CurrentCulture)
            Return String.Format(CultureInfo.CurrentCulture, "{0} {1}", _valueSI, baseUnit.Symbol)
        End Function

        Friend MustOverride Function FindBaseUnit() As MeasurementUnit

        ''' <summary>
        ''' Reads a number as written in the current culture followed by a unit symbol of this
        ''' quantity (the symbol may be left out when symbolOptional); NaN and infinity are refused.
        ''' </summary>
        Friend Shared Function TryParseText(text As String, units As IEnumerable(Of MeasurementUnit), symbolOptional As Boolean,
                                            ByRef number As Double, ByRef unit As MeasurementUnit) As Boolean
            unit = Nothing
            number = 0
            If String.IsNullOrWhiteSpace(text) Then Return False
            Dim t = text.Trim()
            For Each u In units.OrderByDescending(Function(x) x.Symbol.Length)
                If t.EndsWith(u.Symbol, StringComparison.Ordinal) AndAlso TryParseNumber(t.Substring(0, t.Length - u.Symbol.Length), number) Then
                    unit = u
                    Return True
                End If
            Next
            Return symbolOptional AndAlso TryParseNumber(t, number)
        End Function

        Private Shared Function TryParseNumber(text As String, ByRef number As Double) As Boolean
            Return Double.TryParse(text, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.CurrentCulture, number) _
                AndAlso Not Double.IsNaN(number) AndAlso Not Double.IsInfinity(number)
        End Function
    End Class

    ''' <summary>Creates quantities of the kind T.</summary>
    <Serializable>
    Public MustInherit Class MeasurementBase(Of T As {MeasurementBase, New})
        Inherits MeasurementBase

        ''' <summary>A new quantity of value 0.</summary>
        Public Shared Function Create() As T
            Return New T()
        End Function
    End Class

    ''' <summary>
    ''' The quantity kind T with its units U: creation, conversion, parsing, reading and writing
    ''' in a unit.
    ''' </summary>
    <Serializable>
    Public MustInherit Class MeasurementBase(Of T As {MeasurementBase, New}, U As MeasurementUnit(Of T))
        Inherits MeasurementBase(Of T)

        ''' <summary>Digits after the decimal point that SetRoundedValue keeps, in the unit given.</summary>
        Private Const RoundedDigits As Integer = 3

        ''' <summary>A new quantity holding value given in unit (in the base unit when unit is left out).</summary>
        Public Overloads Shared Function Create(Optional value As Double = 0, Optional unit As U = Nothing) As T
            Dim result = New T()
            result.ValueSI = If(unit Is Nothing, value, InBase(value, unit))
            Return result
        End Function

        Public Shared Operator +(a As MeasurementBase(Of T, U), b As MeasurementBase(Of T, U)) As T
            Return Create(a.ValueSI + b.ValueSI)
        End Operator

        Public Shared Operator -(a As MeasurementBase(Of T, U), b As MeasurementBase(Of T, U)) As T
            Return Create(a.ValueSI - b.ValueSI)
        End Operator

        ''' <summary>The ratio of two quantities of one kind (025 HTElement: force over resistance).</summary>
        Public Shared Operator /(a As MeasurementBase(Of T, U), b As MeasurementBase(Of T, U)) As Double
            Return a.ValueSI / b.ValueSI
        End Operator

        ''' <summary>A new quantity of the same value.</summary>
        Public Function Clone() As T
            Return Create(ValueSI)
        End Function

        ''' <summary>Converts value from fromUnit into toUnit.</summary>
        Public Shared Function Convert(value As Double, fromUnit As U, toUnit As U) As Double
            Return fromUnit.Convert(value, toUnit)
        End Function

        ''' <summary>Reads text such as "12.5 cm" (the symbol is required); False for anything else.</summary>
        Public Shared Function TryParse(text As String, <Runtime.InteropServices.Out> ByRef result As T) As Boolean
            Dim number As Double
            Dim unit As MeasurementUnit = Nothing
            If Not TryParseText(text, GetUnits(), False, number, unit) Then Return False
            result = Create(number, DirectCast(unit, U))
            Return True
        End Function

        Public Shared Function GetUnits() As MeasurementUnit(Of T)()
            Return MeasurementUnit(Of T).GetUnits()
        End Function

        Public Shared Function GetUnitSymbols() As String()
            Return MeasurementUnit(Of T).GetUnitSymbols()
        End Function

        ''' <summary>The unit with this symbol, or Nothing.</summary>
        Public Shared Function GetUnit(symbol As String) As MeasurementUnit(Of T)
            Return MeasurementUnit(Of T).Find(symbol)
        End Function

        ''' <summary>The value in unit; VB callers index the quantity with a unit, C# callers use get_Value/set_Value.</summary>
        Default Public Property Item(unit As U) As Double
            Get
                Return Value(unit)
            End Get
            Set(value As Double)
                Me.Value(unit) = value
            End Set
        End Property

        Public Overloads Property Value(unit As U) As Double
            Get
                Return InUnit(ValueSI, unit)
            End Get
            Set(value As Double)
                ValueSI = InBase(value, unit)
            End Set
        End Property

        Public Overloads Function GetValue(unit As U) As Double
            Return Value(unit)
        End Function

        ''' <summary>The value in unit as "0.###" in the current culture, followed by the symbol when showUnit.</summary>
        Public Overloads Function ToString(unit As U, showUnit As Boolean) As String
            Dim text = Value(unit).ToString("0.###", CultureInfo.CurrentCulture)
            Return If(showUnit, text & " " & unit.Symbol, text)
        End Function

        ''' <summary>Stores value given in unit, rounded to RoundedDigits decimals (halves away from zero).</summary>
        Public Sub SetRoundedValue(value As Double, unit As U)
            ValueSI = InBase(System.Math.Round(value, RoundedDigits, MidpointRounding.AwayFromZero), unit)
        End Sub

        Friend Overrides Function FindUnit(symbol As String) As MeasurementUnit
            Return MeasurementUnit(Of T).Find(symbol)
        End Function

        Friend Overrides Function FindBaseUnit() As MeasurementUnit
            Return MeasurementUnit(Of T).GetUnits().FirstOrDefault(Function(x) x.Factor = 1.0)
        End Function
    End Class

End Namespace
