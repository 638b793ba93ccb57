' Draws a signed value diagram along a series of points. Each AddValue or AddUnitValue call adds a
' vertical bar at (X, Y) whose height is the value scaled against MaxValue, puts a rotated label
' at its tip, and joins that tip to the previous one. The join is split where the sign changes.
' Negative values use the red / DXF 1 pair and all others the blue / DXF 5 pair. The previous bar
' and value carry over between calls, so points must be added in drawing order, and Clear resets
' that chain. Unit and UnitVisible push later changes down to labels that were already added.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports SellaVia.Common
Imports SellaVia.ViewGraphic

Public Class FEMBearingGraphic
    Inherits vp_PartPicture
    Implements IMeasurementGraphic

    ''' <summary>
    ''' Height in drawing units given to a value equal to MaxValue, for example 5 with MaxValue 10
    ''' rises 0.125 above z = 0.
    ''' </summary>
    Private _MaxZOrdinate As Double = 0.25
    Private _LineCount As Integer = 0
    ''' <summary>
    ''' The last bar and its value, used to join the next bar to it; Nothing means no bar has been
    ''' added since construction or Clear.
    ''' </summary>
    Private _PreLine As vp_Line = Nothing
    Private _PreValue As Double = 0
    ''' <summary>
    ''' Divisor for bar heights; zero turns scaling off so heights become 0.25 times the raw value.
    ''' </summary>
    Private mMaxWert As Double = 0
    ''' <summary>
    ''' Colour pair for values below zero; the pair below is used for zero and positive values.
    ''' </summary>
    Private mnLineColor As Color = Color.Red
    Private mnDXFColor As Byte = 1
    Private mpLineColor As Color = Color.Blue
    Private mpDXFColor As Byte = 5

    Private _UnitVisible As Boolean
    Property UnitVisible As Boolean Implements IMeasurementGraphic.UnitVisible
        Get
            Return _UnitVisible
        End Get
        Set(ByVal value As Boolean)

            ' Propagates only on an actual change, and only to children implementing the same
            ' interface, so nested measurement graphics follow the flag.
            If _UnitVisible <> value Then
                _UnitVisible = value
                For i As Integer = 0 To Collection.Count - 1
                    If TypeOf Collection(i) Is IMeasurementGraphic Then
                        DirectCast(Collection(i), IMeasurementGraphic).UnitVisible = _UnitVisible
                    End If
                Next
            End If
        End Set
    End Property

    Private _Unit As SellaVia.Measurement.MeasurementUnit
    ''' <summary>
    ''' Generic quantity type of the label most recently built by AddUnitValue; it stays Nothing
    ''' until then, so the Unit setter has nothing to match.
    ''' </summary>
    Private _UnitType As Type
    Property Unit As SellaVia.Measurement.MeasurementUnit
        Get
            Return _Unit
        End Get
        Set(ByVal value As SellaVia.Measurement.MeasurementUnit)
            ' A unit of a different quantity type is ignored, e.g. a Linear unit is not applied
            ' when the labels carry Pointload values.
            If value.GetType.GetGenericArguments()(0) Is _UnitType Then

                _Unit = value

                For i As Integer = 0 To Collection.Count - 1
                    If TypeOf Collection(i) Is vp_Text Then
                        Dim txt As vp_Text = Collection(i)

                        ' Plain labels from AddValue have no generic arguments and are skipped;
                        ' the Unit property is set through reflection because the label's generic
                        ' type is only known at run time.
                        Dim tpy() As Type = txt.GetType.GetGenericArguments()
                        If tpy.Length > 0 Then
                            If tpy(0) Is _UnitType Then

                                txt.GetType.GetProperty("Unit").SetValue(txt, _Unit, Nothing)
                            End If

                        End If
                    End If
                Next
            End If
        End Set
    End Property

    Property MaxValue() As Double
        Get
            Return mMaxWert
        End Get
        Set(ByVal value As Double)
            mMaxWert = value
        End Set
    End Property

    ''' <summary>
    ''' Besides removing the children, forgets the previous bar so the next value starts a new chain
    ''' instead of joining a stale tip.
    ''' </summary>
    Public Overrides Sub Clear()
        MyBase.Clear()
        _LineCount = 0
        _PreLine = Nothing
        _PreValue = 0
    End Sub

    Public Sub AddValue(ByVal X As Double, ByVal Y As Double, ByVal value As Double)
        _LineCount += 1

        Dim line As New vp_Line()
        MyBase.Add(line)
        ' Doubles whatever default width the new line has, separately for screen and printer
        ' output.
        line.LineWidth.Screen *= 2
        line.LineWidth.Printer *= 2
        If mMaxWert <> 0 Then
            line.SetValue(X, Y, 0, X, Y, _MaxZOrdinate * value / mMaxWert)
        Else
            line.SetValue(X, Y, 0, X, Y, _MaxZOrdinate * value)
        End If

        ' Zero counts as positive and gets the blue pair.
        If value < 0 Then
            line.LineColor = mnLineColor
            line.DXFColor = mnDXFColor
        Else
            line.LineColor = mpLineColor
            line.DXFColor = mpDXFColor
        End If

        Dim txt As New vp_Text()
        MyBase.Add(txt)
        ' The label shows the raw value with two decimals in the current culture, not the scaled
        ' height.
        txt.SetValue(line.EndPoint.X, line.EndPoint.Y, line.EndPoint.Z, value.ToString("N2"), Me.Viewport.Font)
        ' A quarter turn, so the text runs along the bar direction.
        txt.Angle = Math.PI * 0.5
        txt.Color = line.LineColor

        ' After the second value the collection holds bar, label, bar, label, so index 1 is the
        ' first label; it is re-aligned only then, and only if nothing else was added before.
        If Collection.Count = 4 Then
            DirectCast(Collection(1), vp_Text).VerticalAlignment = StringAlignment.Near
        End If

        txt.VerticalAlignment = StringAlignment.Center
        If value < 0 Then
            ' Far alignment places negative labels on the opposite side of their anchor from
            ' positive ones.
            txt.HorizontalAlignment = StringAlignment.Far
        Else
            txt.HorizontalAlignment = StringAlignment.Near
        End If

        If _PreLine Is Nothing = False Then
            ' Same sign, with zero matching either side, gives one straight joint in the current
            ' bar's colour.
            If (value >= 0 And _PreValue >= 0) Or (value <= 0 And _PreValue <= 0) Then
                Dim ln As New vp_Line()
                MyBase.Add(ln)
                ln.LineWidth.Screen *= 2
                ln.LineWidth.Printer *= 2
                ln.SetValue(_PreLine.EndPoint.X, _PreLine.EndPoint.Y, _PreLine.EndPoint.Z, line.EndPoint.X, line.EndPoint.Y, line.EndPoint.Z)
                ln.LineColor = line.LineColor
                ln.DXFColor = line.DXFColor
            Else
                Dim ln As New vp_Line()
                MyBase.Add(ln)
                ln.LineWidth.Screen *= 2
                ln.LineWidth.Printer *= 2
                ' The crossing is interpolated by absolute values, e.g. previous 2 at X = 0 and
                ' current -6 at X = 4 gives fraction 2 / 8 = 0.25, so xZero = 1.
                Dim xZero = _PreLine.EndPoint.X + Math.Abs(_PreValue) / (Math.Abs(_PreValue) + Math.Abs(value)) * (line.EndPoint.X - _PreLine.EndPoint.X)
                Dim yZero = _PreLine.EndPoint.Y + Math.Abs(_PreValue) / (Math.Abs(_PreValue) + Math.Abs(value)) * (line.EndPoint.Y - _PreLine.EndPoint.Y)

                ' The first half runs from the previous tip down to z = 0 and takes the previous
                ' value's colour.
                ln.SetValue(_PreLine.EndPoint.X, _PreLine.EndPoint.Y, _PreLine.EndPoint.Z, xZero, yZero, 0)

                If _PreValue < 0 Then
                    ln.LineColor = mnLineColor
                    ln.DXFColor = mnDXFColor
                Else
                    ln.LineColor = mpLineColor
                    ln.DXFColor = mpDXFColor
                End If


                ln = New vp_Line()
                MyBase.Add(ln)
                ln.LineWidth.Screen *= 2
                ln.LineWidth.Printer *= 2

                ' The second half rises from the crossing to the current tip in the current
                ' value's colour.
                ln.SetValue(xZero, yZero, 0, line.EndPoint.X, line.EndPoint.Y, line.EndPoint.Z)


                If value < 0 Then
                    ln.LineColor = mnLineColor
                    ln.DXFColor = mnDXFColor
                Else
                    ln.LineColor = mpLineColor
                    ln.DXFColor = mpDXFColor
                End If

            End If

        End If
        ' Stored last so the next call joins to this bar.
        _PreLine = line
        _PreValue = value
    End Sub
    ''' <summary>
    ''' Builds a measurement label typed by the unit's quantity kind; Pointload labels always show
    ''' their unit, the others follow UnitVisible.
    ''' </summary>
    Private Function Getvp_MeasurementText(ByVal X As Double, ByVal Y As Double, ByVal z As Double, ByVal value As SellaVia.Measurement.MeasurementBase, ByVal unit As SellaVia.Measurement.MeasurementUnit) As vp_Text
        If TypeOf unit Is SellaVia.Measurement.MeasurementUnit(Of SellaVia.Measurement.Linear) Then
            Dim vpMessure As New vp_MeasurementText(Of SellaVia.Measurement.Linear)(Me.Viewport)
            vpMessure.SetValue(X, Y, z, value, unit, _UnitVisible)
            vpMessure.Font = Me.Viewport.Font
            Return vpMessure
        ElseIf TypeOf unit Is SellaVia.Measurement.MeasurementUnit(Of SellaVia.Measurement.Pointload) Then

            Dim vpMessure As New vp_MeasurementText(Of SellaVia.Measurement.Pointload)(Me.Viewport)
            vpMessure.SetValue(X, Y, z, value, unit, True)

            vpMessure.Font = Me.Viewport.Font
            Return vpMessure
        ElseIf TypeOf unit Is SellaVia.Measurement.MeasurementUnit(Of SellaVia.Measurement.PointMoment) Then
            Dim vpMessure As New vp_MeasurementText(Of SellaVia.Measurement.PointMoment)(Me.Viewport)
            vpMessure.SetValue(X, Y, z, value, unit, _UnitVisible)
            vpMessure.Font = Me.Viewport.Font
            Return vpMessure
        ElseIf TypeOf unit Is SellaVia.Measurement.MeasurementUnit(Of SellaVia.Measurement.Lineload) Then
            Dim vpMessure As New vp_MeasurementText(Of SellaVia.Measurement.Lineload)(Me.Viewport)
            vpMessure.SetValue(X, Y, z, value, unit, _UnitVisible)
            vpMessure.Font = Me.Viewport.Font
            Return vpMessure
        ElseIf TypeOf unit Is SellaVia.Measurement.MeasurementUnit(Of SellaVia.Measurement.LineMoment) Then

            Dim vpMessure As New vp_MeasurementText(Of SellaVia.Measurement.LineMoment)(Me.Viewport)
            vpMessure.SetValue(X, Y, z, value, unit, _UnitVisible)

            vpMessure.Font = Me.Viewport.Font
            Return vpMessure
        Else
            ' Any other unit kind yields no label.
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Same bar, colour and joint geometry as AddValue; only the label differs, carrying a
    ''' measurement value and unit instead of formatted text.
    ''' </summary>
    Public Sub AddUnitValue(X As Double, Y As Double, value As Double, unitValue As SellaVia.Measurement.MeasurementBase, unit As SellaVia.Measurement.MeasurementUnit)
        _LineCount += 1

        Dim line As New vp_Line()
        MyBase.Add(line)
        line.LineWidth.Screen *= 2
        line.LineWidth.Printer *= 2
        If mMaxWert <> 0 Then
            line.SetValue(X, Y, 0, X, Y, _MaxZOrdinate * value / mMaxWert)
        Else
            line.SetValue(X, Y, 0, X, Y, _MaxZOrdinate * value)
        End If

        If value < 0 Then
            line.LineColor = mnLineColor
            line.DXFColor = mnDXFColor
        Else
            line.LineColor = mpLineColor
            line.DXFColor = mpDXFColor
        End If

        Dim txt As vp_Text = Getvp_MeasurementText(line.EndPoint.X, line.EndPoint.Y, line.EndPoint.Z, unitValue, unit)
        MyBase.Add(txt)
        txt.Font = Me.Viewport.Font
        ' Records the label's quantity type so a later Unit assignment can find matching labels.
        Dim tpy() As Type = txt.GetType.GetGenericArguments()
        If tpy.Length > 0 Then
            _UnitType = tpy(0)
        Else
            _UnitType = Nothing
        End If
        txt.Angle = Math.PI * 0.5
        txt.Color = line.LineColor

        ' Same first-label alignment rule as in AddValue.
        If Collection.Count = 4 Then
            DirectCast(Collection(1), vp_Text).VerticalAlignment = StringAlignment.Near
        End If

        txt.VerticalAlignment = StringAlignment.Center
        If value < 0 Then
            txt.HorizontalAlignment = StringAlignment.Far
        Else
            txt.HorizontalAlignment = StringAlignment.Near
        End If

        If _PreLine Is Nothing = False Then
            ' Joint rules match AddValue: one segment for equal signs, two segments meeting at z =
            ' 0 when the sign changes.
            If (value >= 0 And _PreValue >= 0) Or (value <= 0 And _PreValue <= 0) Then
                Dim ln As New vp_Line()
                MyBase.Add(ln)
                ln.LineWidth.Screen *= 2
                ln.LineWidth.Printer *= 2
                ln.SetValue(_PreLine.EndPoint.X, _PreLine.EndPoint.Y, _PreLine.EndPoint.Z, line.EndPoint.X, line.EndPoint.Y, line.EndPoint.Z)
                ln.LineColor = line.LineColor
                ln.DXFColor = line.DXFColor
            Else
                Dim ln As New vp_Line()
                MyBase.Add(ln)
                ln.LineWidth.Screen *= 2
                ln.LineWidth.Printer *= 2
                Dim xZero = _PreLine.EndPoint.X + Math.Abs(_PreValue) / (Math.Abs(_PreValue) + Math.Abs(value)) * (line.EndPoint.X - _PreLine.EndPoint.X)
                Dim yZero = _PreLine.EndPoint.Y + Math.Abs(_PreValue) / (Math.Abs(_PreValue) + Math.Abs(value)) * (line.EndPoint.Y - _PreLine.EndPoint.Y)

                ln.SetValue(_PreLine.EndPoint.X, _PreLine.EndPoint.Y, _PreLine.EndPoint.Z, xZero, yZero, 0)

                If _PreValue < 0 Then
                    ln.LineColor = mnLineColor
                    ln.DXFColor = mnDXFColor
                Else
                    ln.LineColor = mpLineColor
                    ln.DXFColor = mpDXFColor
                End If


                ln = New vp_Line()
                MyBase.Add(ln)
                ln.LineWidth.Screen *= 2
                ln.LineWidth.Printer *= 2

                ln.SetValue(xZero, yZero, 0, line.EndPoint.X, line.EndPoint.Y, line.EndPoint.Z)


                If value < 0 Then
                    ln.LineColor = mnLineColor
                    ln.DXFColor = mnDXFColor
                Else
                    ln.LineColor = mpLineColor
                    ln.DXFColor = mpDXFColor
                End If

            End If

        End If
        ' Keeps the chain state shared with AddValue, so both kinds of call can be mixed in one
        ' diagram.
        _PreLine = line
        _PreValue = value
    End Sub

End Class
