' Text element that shows a measurement converted to a chosen unit, with an optional unit symbol.
' SetValue stores the value, unit and visibility, picks a number format from the unit symbol, and
' passes the formatted text to the base element. The Unit and UnitVisible setters rebuild the text
' from the stored value, so SetValue must have run before either changes.
Imports SellaVia.unvell.ReoGrid.DataFormat
Imports SellaVia.ViewGraphic
Imports SellaVia.Measurement
Imports SellaVia

Public Class vp_MeasurementText(Of TMeasureType As {New, MeasurementBase})
        Inherits vp_Text
        Implements IMeasurementGraphic


        Private _value As MeasurementBase(Of TMeasureType, MeasurementUnit(Of TMeasureType))
        Private _unit As MeasurementUnit(Of TMeasureType)
        Private _UnitVisible As Boolean
        Private _FormatString As String = String.Empty

        Public Sub New(ByRef _Viewport As vp_Viewport)
            MyBase.New(_Viewport)
        End Sub

        ''' <summary>
        ''' Shadows hides every base SetValue overload by name. A call made through a vp_Text
        ''' reference still reaches the base version.
        ''' </summary>
        Public Shadows Sub SetValue(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, Value As MeasurementBase(Of TMeasureType, MeasurementUnit(Of TMeasureType)), unit As MeasurementUnit(Of TMeasureType), unitVisible As Boolean)
            _value = Value
            _unit = unit
            _UnitVisible = unitVisible
            SetFormatString()

            If _UnitVisible Then
                MyBase.SetValue(X, Y, Z, String.Format("{0} {1}", _value.Value(_unit).ToString(_FormatString), _unit.Symbol))
            Else
                MyBase.SetValue(X, Y, Z, String.Format("{0}", _value.Value(_unit).ToString(_FormatString)))
            End If
        End Sub

        Public Property Unit As MeasurementUnit(Of TMeasureType)
            Get
                Return _unit
            End Get
            Set(value As MeasurementUnit(Of TMeasureType))
                ' The comparison is by reference, so assigning the same unit instance skips
                ' reformatting.
                If _unit Is value Then Exit Property
                _unit = value

                SetFormatString()
                SetContentText()
            End Set
        End Property

        Public Property UnitVisible As Boolean Implements IMeasurementGraphic.UnitVisible
            Get
                Return _UnitVisible
            End Get
            Set(value As Boolean)
                If _UnitVisible = value Then Exit Property
                _UnitVisible = value
                SetContentText()
            End Set
        End Property


        Private Sub SetContentText()
            If _UnitVisible Then
                ' Formatting uses the current culture's decimal separator.
                ContentText = String.Format("{0} {1}", _value.Value(_unit).ToString(_FormatString), _unit.Symbol)
            Else
                ContentText = String.Format("{0}", _value.Value(_unit).ToString(_FormatString))
            End If
        End Sub

        ''' <summary>
        ''' The unit symbol is matched exactly. For example, "0.0#" shows 12.5 as "12.5" and 12.456
        ''' as "12.46", "0.00#" shows 1.5 as "1.50", and "0.00" shows 3 as "3.00".
        ''' </summary>
        Private Sub SetFormatString()

            Select Case _unit.Symbol
                Case "mm", "cm"
                    _FormatString = "0.0#"
                Case "m", "inch"
                    _FormatString = "0.00#"
                Case "N"
                    _FormatString = "0.0#"
                Case "kN", "kN_m"
                    _FormatString = "0.00"
                Case Else
                    _FormatString = "0.00"
            End Select

        End Sub

    End Class
