' Two TextBox subclasses check numeric, free-text or measurement input as it is typed and again
' when the field is left. NumEdit filters key presses by RangeOfValue. On Validating it evaluates
' the text through ADFormularParser, or MeasurementConverter for measurements, writes any computed
' result back, enforces the inclusive Min..Max range, and raises AfterChanged only when the text
' differs from the baseline taken on Enter. Escape restores that baseline and raises Cancel.
' NumEditNL checks each key by whether the resulting text would still parse, and on Validating
' only requires a parseable number. In both, Up, Down and Enter move focus between fields.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports SellaVia.Measurement


Public Class NumEdit
	Inherits TextBox

	Public Delegate Sub AfterChangedEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)

	''' <summary>
	''' Shared by every NumEdit: a key press in any box sets it to True. Enter and Escape never
	''' reach the handler that sets it, because OnKeyPress swallows them.
	''' </summary>
	Public Shared Changed As Boolean

	Public Delegate Sub CancelEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)

	Public Event AfterChanged As AfterChangedEventHandler

       Public Event Cancel As CancelEventHandler

#Region "variables"

       ''' <summary>
       ''' Chooses both the key filtering and the Validating path. Text skips all checks, and Varia
       ''' accepts measurement strings converted into Unit. The shown code treats the Plus variants
       ''' exactly like their signed counterparts, so limits come only from Min and Max.
       ''' </summary>
       Public Enum RangeValue
           Num_Real
           Num_Integer
           Num_RealPlus
           Num_IntegerPlus
           Text
           Varia
           ' 001's designer files name the real range so.
           MinToMax = Num_Real
       End Enum ' Range

       ''' <summary>The error numbers _Error holds.</summary>
       Public Enum ErrorCode
           Success = 0
           NumberToSmall = 110
           NumberToBig = 120
           ParserError = 130
       End Enum

       ''' <summary>Character codes of the keys the numeric boxes treat specially.</summary>
       Public Enum KeyCode
           BackSpace = 8
           Comma = 44
           Point = 46
           Key0 = 48
           Key1 = 49
           Key2 = 50
           Key3 = 51
           Key4 = 52
           Key5 = 53
           Key6 = 54
           Key7 = 55
           Key8 = 56
           Key9 = 57
       End Enum


       <Description("zulässiger Zahlenbereich"), Category("Wertebereich")> _
       Public Property RangeOfValue() As RangeValue

       <Description("untere Grenze für den Wertebereich"), Category("Wertebereich")> _
       Public Property Min() As Double = 0

       <Description("obere Grenze für den Wertebereich"), Category("Wertebereich")>
       Public Property Max() As Double = 100


       ''' <summary>
       ''' Holds an ErrorCode value. It is reset to Success on Enter, on Click and at the start of
       ''' each validation, and is read through NotError.
       ''' </summary>
       Private _Error As Integer
       ''' <summary>
       ''' Baseline text taken on Enter, and on a Click before any edit. Validating compares against
       ''' it to decide on AfterChanged, and Escape restores it.
       ''' </summary>
       Private _PreText As String

       ''' <summary>
       ''' Captured once per instance from the current culture, so the key filter does not pick up a
       ''' later culture change.
       ''' </summary>
       Private _NumberDecimalSeparator As Char = System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator

#End Region ' ##########################

#Region "properties"


       <Description("aktueller Wert"), Category("Wertebereich")>
       Property Value As String
           Get
               ' Returns a normalized form of the text, not the raw text, because the
               ' culture-dependent CInt/CDbl conversion reformats it. Under a comma culture "3,50"
               ' reads back as "3,5" in real mode and "4" in integer mode, since 3.5 rounds to
               ' even. Any conversion failure lands in the Catch and yields the same defaults as
               ' empty text.
               Try
                   If Text <> "" Then
                       Select Case _RangeOfValue
                           Case RangeValue.Num_Integer, RangeValue.Num_IntegerPlus

                               Return CInt(Text).ToString

                           Case RangeValue.Num_Real, RangeValue.Num_RealPlus

                               Return CDbl(Text).ToString

                           ' For measurements the text is converted into the current Unit when it
                           ' parses. Otherwise, or when there is no unit, the raw text is returned
                           ' unchanged.
                           Case RangeValue.Varia
                               If _unit IsNot Nothing Then
                                   Dim v As Double = 0
                                   If MeasurementConverter.TryParse(Text, _unit, v) Then
                                       Return v.ToString()
                                   Else
                                       Return Text
                                   End If
                               Else
                                   Return Text
                               End If
                           Case Else
                               Return Text
                       End Select
                   Else
                       ' Empty text reads as "" in Text mode and as "0" in every other mode.
                       If _RangeOfValue = RangeValue.Text Then
                           Return ""
                       Else
                           Return "0"
                       End If
                   End If

               Catch
                   If _RangeOfValue = RangeValue.Text Then
                       Return ""
                   Else
                       Return "0"
                   End If
               End Try
           End Get
           Set(ByVal value As String)
               Text = value
           End Set
       End Property

       ReadOnly Property NotError As Boolean
           Get
               Return _Error = ErrorCode.Success
           End Get
       End Property

       Private _unit As MeasurementUnit = Nothing
       Private _oldUnit As MeasurementUnit = Nothing
       Property Unit As MeasurementUnit
           Get
               Return _unit
           End Get
           Set(ByVal value As MeasurementUnit)
               ' Only a change of unit triggers SetMinMax, so assigning the same unit again leaves
               ' Min and Max untouched.
               If _unit Is Nothing OrElse Not _unit.Equals(value) Then
                   _unit = value
                   SetMinMax()
               End If
           End Set
       End Property

       ''' <summary>
       ''' Rescales Min and Max from the previous unit to the new one, so the limits keep the same
       ''' physical size. On the first assignment there is no previous unit, so the limits are taken
       ''' as already being in that unit and only the unit is remembered.
       ''' </summary>
       Private Sub SetMinMax()
           If _oldUnit IsNot Nothing And _unit IsNot Nothing Then
               ' Requires Unit's runtime type to be a constructed generic type. Its first type
               ' argument needs a parameterless constructor and a public static Convert taking
               ' (value, from unit, to unit). Otherwise reflection throws here or at Invoke.
               Dim u = Activator.CreateInstance(_unit.GetType.GetGenericArguments(0))
               Dim m = u.GetType.GetMethod("Convert", Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static Or
                                   Reflection.BindingFlags.FlattenHierarchy Or
                                   Reflection.BindingFlags.InvokeMethod)
               Dim p() As Object = {_Min, _oldUnit, _unit}
               ' Invoke returns Object, which the assignment turns back into Double. The same
               ' argument array is reused for Max with only the value slot replaced.
               _Min = m.Invoke(u, p)
               p(0) = _Max
               _Max = m.Invoke(u, p)
           End If
           _oldUnit = _unit
       End Sub

#End Region ' ####################################

       ''' <summary>
       ''' Swallows carriage return and escape before the KeyPress event is raised, so
       ''' NumEdit_KeyPress never sees them. Their actions are carried out in NumEdit_KeyDown.
       ''' </summary>
       Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
           Dim key As Integer = Convert.ToInt32(e.KeyChar)
           If key = 13 OrElse key = 27 Then
               e.Handled = True
           Else
               MyBase.OnKeyPress(e)
           End If
       End Sub

       Private Sub NumEdit_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter

           ' Selecting everything on entry lets the first typed key replace the old value.
           Me.Select(0, Text.Length)
           _Error = ErrorCode.Success
           _PreText = Text

       End Sub

       Private Sub NumEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click

           _Error = ErrorCode.Success
           ' A click that places the caret in text the user has edited keeps the baseline.
           If Not Modified Then _PreText = Text

       End Sub

       Private Sub NumEdit_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Validating

           ' A hidden box is accepted before the error reset, so its text, error state and
           ' AfterChanged stay as they were.
           If Not Visible Then Exit Sub
           _Error = ErrorCode.Success

           Try

               If _RangeOfValue = RangeValue.Text Then Exit Sub

               ' An empty field is filled before parsing: with Min = 5 it becomes "5", and with
               ' Min = 0 or -3 it becomes "0".
               If Text = "" Then
                   If _Min <= 0 Then Text = "0"
                   If _Min > 0 Then Text = _Min.ToString
               End If

               Dim val As Double

               ' In Varia mode, text that already parses as one of the measurement kinds bypasses
               ' the formula parser. Any other text, including plain arithmetic, goes through the
               ' parser first.
               Dim isMeasurement As Boolean = False
               If _RangeOfValue = RangeValue.Varia Then
                   isMeasurement = IsMeasurementUnit()
               End If
               If isMeasurement = False Then
                   ADFormularParser.Obj.Formular = Text
                   val = ADFormularParser.Obj.Result
                   If ADFormularParser.Obj.IsError Then
                       e.Cancel = True
                       _Error = ErrorCode.ParserError
                       Exit Sub
                   End If

                   ' Unless the parser reports IsOneValue, its Result replaces the typed text, so
                   ' the later steps and AfterChanged see the computed number.
                   If Not ADFormularParser.Obj.IsOneValue Then
                       Select Case _RangeOfValue
                           Case RangeValue.Num_Integer, RangeValue.Num_IntegerPlus

                               ' Math.Round rounds halves to even, so a result of 2.5 becomes "2"
                               ' and 3.5 becomes "4".
                               Text = Math.Round(val).ToString("0")

                           Case RangeValue.Num_Real, RangeValue.Num_RealPlus, RangeValue.Varia
                               Text = val.ToString

                           Case Else
                               Exit Select
                       End Select
                   End If
               End If

               ' A Varia box with no unit is accepted without any range check. Otherwise the text
               ' is converted into Unit, the same unit SetMinMax keeps Min and Max in.
               If _RangeOfValue = RangeValue.Varia Then
                   If _unit Is Nothing Then Exit Sub
                   val = MeasurementConverter.Parse(Text, _unit)
               Else
                   val = CDbl(Text)
               End If

               ' Both limits are inclusive: with Min = 0 and Max = 100, a value of 100 passes and
               ' 100.5 fails as NumberToBig.
               If val < _Min Then
                   MsgBox(Text + " < " + _Min.ToString + " !", MsgBoxStyle.Critical, "Eingabefehler")
                   _Error = ErrorCode.NumberToSmall
               End If

               If val > _Max Then
                   MsgBox(Text + " > " + _Max.ToString + " !", MsgBoxStyle.Critical, "Eingabefehler")
                   _Error = ErrorCode.NumberToBig
               End If
               ' Cancelling keeps focus in the box. The comparison is on text, so a baseline "5"
               ' and an entry "5.0" count as a change, while leaving an untouched field raises
               ' nothing.
               If _Error <> ErrorCode.Success Then
                   e.Cancel = True
               Else
                   If Text <> _PreText Then

                       RaiseEvent AfterChanged(Me, EventArgs.Empty)

                   End If
               End If

           Catch ex As Exception

               ' A failing conversion, such as CDbl on text the parser left as typed or
               ' MeasurementConverter.Parse, is reported and cancels validation. _Error stays at
               ' Success in this case.
               MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
               e.Cancel = True

           End Try

       End Sub

       Private Sub NumEdit_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

           Changed = True

           ' Text and Varia boxes take every key unfiltered.
           If (RangeOfValue = RangeValue.Text) Or (RangeOfValue = RangeValue.Varia) Then                          ' text_field
               Exit Sub
           End If

           Select Case Asc(e.KeyChar)

               ' Backspace, minus and digits pass through untouched. Keys with no Case, such as
               ' letters, are not suppressed either, so Validating is the real check.
               Case System.Windows.Forms.Keys.Back

               Case KeyCode.Comma, KeyCode.Point

                   If (RangeOfValue = RangeValue.Num_Integer) Or (RangeOfValue = RangeValue.Num_IntegerPlus) Then
                       e.Handled = True
                       Exit Sub
                   End If

                   ' The culture's own separator is inserted normally at the caret. The other of
                   ' comma and point is swallowed and replaced by the separator appended at the
                   ' end of the text, at most once. Under a comma culture, typing "." in "12"
                   ' gives "12,", but in "12,5" it does nothing.
                   If e.KeyChar = _NumberDecimalSeparator Then Exit Sub

                   e.Handled = True
                   If (Me.Text.IndexOf(_NumberDecimalSeparator) >= 0) And (Me.Text.IndexOf(_NumberDecimalSeparator) < Me.Text.Length) Then
                   Else
                       Me.AppendText(_NumberDecimalSeparator)
                   End If

               Case 45
               Case KeyCode.Key0 To KeyCode.Key9

           End Select

       End Sub

       ''' <summary>
       ''' Up sends Shift+Tab to reach the previous control, while Down and Enter send Tab to reach
       ''' the next. Leaving the box triggers Validating, which may cancel and keep focus.
       ''' </summary>
       Private Sub NumEdit_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

           Select Case e.KeyCode

               Case System.Windows.Forms.Keys.Up

                   SendKeys.Send("+{TAB}")

               Case System.Windows.Forms.Keys.Down

                   SendKeys.Send("{TAB}")

               Case System.Windows.Forms.Keys.Enter

                   SendKeys.Send("{TAB}")

               ' Restores the text stored on Enter or on a Click before any edit.
               Case System.Windows.Forms.Keys.Escape

                   Text = _PreText
                   RaiseEvent Cancel(Me, EventArgs.Empty)

           End Select

       End Sub

       ''' <summary>
       ''' Tries the seven measurement kinds in a fixed order and returns True at the first that
       ''' parses Text. The parsed values are discarded; only the outcome steers Validating.
       ''' </summary>
       Private Function IsMeasurementUnit() As Boolean
           Dim result As Boolean
           Dim lin As Linear = Nothing
           If Linear.TryParse(Text, lin) Then
               result = True
           Else
               Dim sur As Surface = Nothing
               If Surface.TryParse(Me.Text, sur) Then
                   result = True
               Else
                   Dim lload As Lineload = Nothing
                   If Lineload.TryParse(Me.Text, lload) Then
                       result = True
                   Else
                       Dim pload As Pointload = Nothing
                       If Pointload.TryParse(Me.Text, pload) Then
                           result = True
                       Else
                           Dim dload As Distributedload = Nothing
                           If Distributedload.TryParse(Me.Text, dload) Then
                               result = True
                           Else
                               Dim lmoment As LineMoment = Nothing
                               If LineMoment.TryParse(Me.Text, lmoment) Then
                                   result = True
                               Else
                                   Dim pmoment As PointMoment = Nothing
                                   If PointMoment.TryParse(Me.Text, pmoment) Then
                                       result = True
                                   Else
                                       result = False
                                   End If
                               End If
                           End If
                       End If
                   End If
               End If
           End If
           Return result
       End Function

   End Class

   ''' <summary>
   ''' Filters each key by whether the resulting text would still parse. On Validating it only
   ''' requires int and float fields to parse, and it applies no range limits.
   ''' </summary>
   Public Class NumEditNL
       Inherits TextBox

       ''' <summary>
       ''' The aliases share float's value, so a box set to Positive or N3 is filtered and validated
       ''' exactly like float.
       ''' </summary>
       Public Enum EditType
           [float]
           [int]
           text
           varia
           ' The spellings 001's designer files set: numbers (float), and Void for a field with no restriction.
           Standard = [float]
           Simple = [float]
           [Double] = [float]
           PositiveDouble = [float]
           Positive = [float]
           Linear = [float]
           N3 = [float]
           Void = varia
       End Enum

       Public Property ValueType As EditType = EditType.float

       Public Property Value As Double
           Set(value As Double)
               ' Formats with at most five decimals in the current culture: 3.14159265 becomes
               ' 3.14159, and 2 becomes "2".
               Me.Text = value.ToString("0.#####")
           End Set
           Get
               Dim val As Double = 0
               Dim res As Decimal = 0

               ' Parses as Decimal in the current culture and widens the result to Double. Text
               ' that fails, including empty text, reads as 0.
               Dim b As Boolean = Decimal.TryParse(Me.Text, res)

               val = res
               If b Then
                   Return val
               Else
                   Return 0
               End If
           End Get
       End Property

       Private _NumberDecimalSeparator As Char = System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator

       Public Sub New()
           MyBase.New()
       End Sub

       Private Sub NumEditNL_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles Me.KeyPress
           If Char.IsControl(e.KeyChar) = True Then Exit Sub
           Dim val As Decimal
           ' Re-read on every key, so a culture change takes effect without recreating the box.
           _NumberDecimalSeparator = System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator
           If e.KeyChar = " " And (_ValueType <> EditType.text) And Not (_ValueType = EditType.varia) Then
               e.Handled = True
               Exit Sub
           End If
           Select Case _ValueType
               Case EditType.float
                   ' Comma and point are both rewritten to the culture separator before the checks
                   ' below, so either key types the same character.
                   If Asc(e.KeyChar) = NumEdit.KeyCode.Comma OrElse Asc(e.KeyChar) = NumEdit.KeyCode.Point Then
                       If e.KeyChar.Equals(_NumberDecimalSeparator) = False Then
                           e.KeyChar = _NumberDecimalSeparator
                       End If
                   End If
                   ' When the whole text is not selected, the key is accepted only if the text
                   ' with the key appended parses, regardless of caret position. So "5" plus "a"
                   ' is refused, while "-" plus "5" is allowed. An empty box has SelectedText
                   ' equal to Text, so it falls through to the single-key test.
                   If Me.SelectedText <> Me.Text Then
                       e.Handled = Decimal.TryParse(Me.Text + e.KeyChar, val) = False
                       Exit Sub
                   End If
                   ' With the whole text selected, the key replaces it, so only the key itself
                   ' must parse. Minus and the separator are let through so a number can start
                   ' with them.
                   If (e.KeyChar = "-" Or e.KeyChar = _NumberDecimalSeparator) = False Then
                       e.Handled = Decimal.TryParse(e.KeyChar, val) = False
                   End If
               Case EditType.int
                   Dim val2 As Integer
                   ' Same scheme for integers but with no separator exception, so any point or
                   ' comma is refused.
                   If Me.SelectedText <> Me.Text Then
                       e.Handled = Integer.TryParse(Me.Text + e.KeyChar, val2) = False
                       Exit Sub
                   End If
                   If e.KeyChar <> "-" Then
                       e.Handled = Integer.TryParse(e.KeyChar, val2) = False
                   End If
           End Select
       End Sub

       Public Overloads Function GetValue(Of T)() As T
           ' Converts the raw Text using the current culture and throws when it cannot become T,
           ' for example empty text requested as Integer.
           Return CType(Convert.ChangeType(Me.Text, GetType(T)), T)
       End Function

       Private Sub NumEdit_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
           Select Case e.KeyCode
               Case System.Windows.Forms.Keys.Up
                   SendKeys.Send("+{TAB}")
               Case System.Windows.Forms.Keys.Down
                   SendKeys.Send("{TAB}")
               Case System.Windows.Forms.Keys.Enter
                   SendKeys.Send("{TAB}")
           End Select
       End Sub

       Private Sub NumEditNL_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Validating
           Try
               ' Only parseability as Double is required, so an int field holding a pasted
               ' fraction still passes. Text and varia fields are never cancelled.
               If Me._ValueType = EditType.int Or Me._ValueType = EditType.float Then
                   Dim val As Double = 0
                   If Double.TryParse(Me.Text, val) = False Then e.Cancel = True
               End If
           Catch ex As Exception
           End Try
       End Sub

   End Class
