Imports System.Reflection

Namespace Measurement

    ''' <summary>
    ''' A unit: its symbol, its name and how many base units of its quantity one of it holds.
    ''' </summary>
    Public MustInherit Class MeasurementUnit
        Private ReadOnly _symbol As String
        Private ReadOnly _name As String
        Private ReadOnly _factor As Double

        Friend Sub New(symbol As String, name As String, factor As Double)
            _symbol = symbol
            _name = name
            _factor = factor
        End Sub

        Public ReadOnly Property Symbol As String
            Get
                Return _symbol
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

        ''' <summary>Base units of the quantity in one of this unit.</summary>
        Friend ReadOnly Property Factor As Double
            Get
                Return _factor
            End Get
        End Property

        ''' <summary>All units of the same quantity, this one included.</summary>
        Friend MustOverride Function Siblings() As IEnumerable(Of MeasurementUnit)

        Public Overrides Function ToString() As String
            Return _symbol
        End Function
    End Class

    ''' <summary>
    ''' A unit of the quantity T. The units of T are the public shared fields of T of this type.
    ''' </summary>
    Public Class MeasurementUnit(Of T)
        Inherits MeasurementUnit

        Private Shared s_units As MeasurementUnit(Of T)()

        Friend Sub New(symbol As String, name As String, factor As Double)
            MyBase.New(symbol, name, factor)
        End Sub

        ''' <summary>Converts a value in this unit into toUnit.</summary>
        Public Function Convert(value As Double, toUnit As MeasurementUnit(Of T)) As Double
            If toUnit Is Me Then Return value
            Return MeasurementBase.InUnit(value * Factor, toUnit)
        End Function

        ''' <summary>A unit object of its own with this unit's symbol, name and factor; it equals this unit.</summary>
        Public Function Copy() As MeasurementUnit(Of T)
            Return New MeasurementUnit(Of T)(Symbol, Name, Factor)
        End Function

        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is MeasurementUnit(Of T) AndAlso DirectCast(obj, MeasurementUnit(Of T)).Symbol = Symbol
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return Symbol.GetHashCode()
        End Function

        ''' <summary>All units of T, in the order T declares them.</summary>
        Public Shared Function GetUnits() As MeasurementUnit(Of T)()
            Return DirectCast(Units().Clone(), MeasurementUnit(Of T)())
        End Function

        Private Shared Function Units() As MeasurementUnit(Of T)()
            If s_units Is Nothing Then
                s_units = (From f In GetType(T).GetFields(BindingFlags.Public Or BindingFlags.Static)
                           Where f.FieldType Is GetType(MeasurementUnit(Of T))
                           Order By f.MetadataToken
                           Select DirectCast(f.GetValue(Nothing), MeasurementUnit(Of T))).ToArray()
            End If
            Return s_units
        End Function

        Public Shared Function GetUnitSymbols() As String()
            Return Units().Select(Function(u) u.Symbol).ToArray()
        End Function

        Friend Overrides Function Siblings() As IEnumerable(Of MeasurementUnit)
            Return Units()
        End Function

        ''' <summary>The unit of T with this symbol, or Nothing.</summary>
        Friend Shared Function Find(symbol As String) As MeasurementUnit(Of T)
            If symbol Is Nothing Then Return Nothing
            Return Units().FirstOrDefault(Function(u) u.Symbol = symbol.Trim())
        End Function
    End Class

End Namespace
