' Provides a combo box for numeric or free-text entry, whose behaviour is chosen by RangeOfValue.
' KeyPress filters typed characters and normalises the decimal separator. KeyDown turns arrows and
' Enter into focus moves, and Escape into an undo. When focus leaves, Validated evaluates the text
' as a formula through the shared ADFormularParser.Obj, clamps empty input, and checks the result
' against Min and Max. _PreText and _Error are captured on Enter or Click and read back during
' validation. AfterChanged is raised only for a valid value that differs from the text captured on
' entry.
Imports System.ComponentModel
Imports SellaVia.Windows.NumEdit

Public Class NumComboBox
    Inherits ComboBox
    Public Event AfterChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Event Cancel(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Shared across all instances and set to True by any key press in any NumComboBox. Nothing in
    ''' this class resets it.
    ''' </summary>
    Public Shared Changed As Boolean
    Private _RangeOfValue As RangeValue
    Private _Min As Double = 0.0
    Private _Max As Double = 100.0
    ''' <summary>
    ''' Holds the outcome of the last validation. It is reset only in the Enter and Click handlers,
    ''' so a failed check stays recorded until the user re-enters the control.
    ''' </summary>
    Private _Error As Integer
    Private _PreText As String
    ''' <summary>
    ''' Takes the first character of the current culture's decimal separator, read once when the
    ''' instance is created.
    ''' </summary>
    Private _NumberDecimalSeparator As Char = System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator


    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Wertebereichstyp
    ''' </summary>
    <Description("zulässiger Zahlenbereich"), Category("Wertebereich")>
    Public Property RangeOfValue As RangeValue
        Get
            Return _RangeOfValue
        End Get
        Set(ByVal Value As RangeValue)
            _RangeOfValue = Value
        End Set
    End Property

    ''' <summary>
    ''' kleinster Wert eine Argumentenbereiches
    ''' </summary>
    <Description("untere Grenze für den Wertebereich"), Category("Wertebereich")>
    Public Property Min As Double
        Get
            Return _Min
        End Get
        Set
            _Min = Value
        End Set
    End Property

    ''' <summary>
    ''' größter Wert eine Argumentenbereiches
    ''' </summary>
    <Description("obere Grenze für den Wertebereich"), Category("Wertebereich")>
    Public Property Max As Double
        Get
            Return _Max
        End Get
        Set
            _Max = Value
        End Set
    End Property

    ''' <summary>
    ''' Wert
    ''' </summary>
    <Description("aktueller Wert"), Category("Wertebereich")>
    Public Property Value As String
        Get
            ' In VB, assigning to Value inside the getter sets the return value. Integer ranges
            ' round through CInt, so "3.7" returns "4". Real ranges reformat through CDbl.
            Try
                If Me.Text <> "" Then

                    Select Case _RangeOfValue
                        Case RangeValue.Num_Integer, RangeValue.Num_IntegerPlus
                            Value = CInt(Me.Text).ToString
                        Case RangeValue.Num_Real, RangeValue.Num_RealPlus
                            Value = CDbl(Me.Text).ToString
                        Case Else
                            Value = Me.Text
                    End Select

                Else

                    If _RangeOfValue = RangeValue.Text Then
                        Value = ""
                    Else
                        Value = "0"
                    End If

                End If
            Catch
                ' If the conversion fails, for example on "abc" in a numeric range, the getter
                ' falls back to "0", or to "" for the Text range, instead of throwing.
                If _RangeOfValue = RangeValue.Text Then
                    Value = ""
                Else
                    Value = "0"
                End If
            End Try
        End Get
        Set(ByVal Value As String)
            Me.Text = Value
            ' Collapses any highlighted selection to the start and clears SelectedValue, so the
            ' assigned text is not treated as a chosen list item.
            Me.SelectionStart = 0
            Me.SelectionLength = 0
            Me.SelectedValue = Nothing
        End Set
    End Property

    Public ReadOnly Property NotError As Boolean
        Get
            ' True only while _Error is 0.
            Return If(_Error = 0, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Suppresses the Enter and Escape key presses
    ''' </summary>
    ''' <param name="e">information about the event</param>
    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        Dim ch As Integer = AscW(e.KeyChar)

        '13 = Enter
        '27 = ESC
        If ch = 13 OrElse ch = 27 Then
            ' Marking Enter and Escape as handled stops the character from reaching the base combo
            ' box. Their actions are carried out in NumComboBox_KeyDown instead.
            e.Handled = True
        Else
            MyBase.OnKeyPress(e)
        End If
    End Sub

    Private Sub NumComboBox_Enter(sender As Object, e As EventArgs) Handles Me.Enter
        ' Selects the whole text so typing replaces it. It also records the starting text, which
        ' Escape restores and Validated compares against.
        Me.Select(0, Me.Text.Length)
        _Error = ErrorCode.Success
        _PreText = Me.Text
    End Sub

    Private Sub NumComboBox_Click(sender As Object, e As EventArgs) Handles Me.Click
        _Error = ErrorCode.Success
        _PreText = Me.Text
    End Sub

    Private Sub NumComboBox_Validated(sender As Object, e As EventArgs) Handles Me.Validated

        ' A hidden control is not validated.
        If Not Me.Visible Then
            Exit Sub
        End If


        Try

            If _RangeOfValue <> RangeValue.Text Then
                If Me.Text = "" Then

                    ' Empty numeric input becomes "0", or becomes Min when Min is positive; for
                    ' example, Min = 5 gives "5".
                    If _Min <= 0 Then
                        Me.Text = "0"
                    End If

                    If _Min > 0 Then
                        Me.Text = _Min.ToString
                    End If

                End If

            Else
                Exit Sub
            End If

            ' The text is evaluated as a formula. If the parser reports an error, focus is
            ' returned and _Error is set to ParserError.
            ADFormularParser.Obj.Formular = Me.Text
            Dim dblValue As Double = ADFormularParser.Obj.Result

            If ADFormularParser.Obj.IsError Then
                Me.Focus()
                _Error = ErrorCode.ParserError
                Exit Sub
            End If

            ' When IsOneValue is False, the text is replaced by the parser's Result. For an
            ' integer range, "2*3.6" gives 7.2, shown as "7". Math.Round uses banker's rounding,
            ' so 2.5 becomes "2".
            If Not ADFormularParser.Obj.IsOneValue Then

                Select Case _RangeOfValue

                    Case RangeValue.Num_Integer, RangeValue.Num_IntegerPlus
                        Me.Text = Math.Round(dblValue).ToString("0")

                    Case RangeValue.Num_Real, RangeValue.Num_RealPlus
                        Me.Text = dblValue.ToString

                End Select

            End If

            If CDbl(Me.Text) < _Min Then
                MsgBox(Me.Text & " < " & _Min.ToString & " !", MsgBoxStyle.Critical, "Eingabefehler")
                _Error = ErrorCode.NumberToSmall
            End If

            If CDbl(Me.Text) > _Max Then
                MsgBox(Me.Text & " > " & _Max.ToString & " !", MsgBoxStyle.Critical, "Eingabefehler")
                _Error = ErrorCode.NumberToBig
            End If

            ' On a range error, focus is pulled back, so the user stays in the field until the
            ' value fits.
            If _Error <> ErrorCode.Success Then
                Me.Focus()
            Else
                If Me.Text <> _PreText Then
                    RaiseEvent AfterChanged(Me, EventArgs.Empty)
                End If
            End If


        Catch ex As Exception
            ' Any conversion or parser exception is shown to the user and focus is pulled back,
            ' instead of letting the exception leave the event.
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Focus()
        End Try

    End Sub

    Private Sub NumComboBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles Me.KeyPress

        Changed = True

        If RangeOfValue = RangeValue.Text Then
            Exit Sub
        End If

        ' In the Text range every key passes unfiltered. Backspace always passes.
        Dim lKey As Integer = Asc(e.KeyChar)
        Select Case lKey

            'Backspace
            Case KeyCode.BackSpace
                Exit Sub

            Case KeyCode.Comma, KeyCode.Point

                ' Integer ranges reject both comma and point outright.
                If RangeOfValue = RangeValue.Num_Integer Or RangeOfValue = RangeValue.Num_IntegerPlus Then
                    e.Handled = True
                    Exit Sub
                End If

                ' A key matching the culture's separator passes unchanged. The other key is
                ' suppressed and replaced by the separator at the end of the text, unless one is
                ' already present; with "," as the separator, typing "." on "12" gives "12,".
                If e.KeyChar = _NumberDecimalSeparator Then
                    Exit Sub
                End If

                e.Handled = True
                If Me.Text.IndexOf(_NumberDecimalSeparator) >= 0 And Me.Text.IndexOf(_NumberDecimalSeparator) < Me.Text.Length Then
                    Exit Sub
                End If
                Me.Text &= _NumberDecimalSeparator
                Me.SelectionStart = Me.Text.Length


            Case Asc("-"), KeyCode.Key0, KeyCode.Key1, KeyCode.Key2, KeyCode.Key3, KeyCode.Key4, KeyCode.Key5, KeyCode.Key6, KeyCode.Key7, KeyCode.Key8, KeyCode.Key9
            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' Up sends Shift+Tab and Down or Enter sends Tab, so these keys move focus to the previous or
    ''' next control. Escape restores the text captured on entry and raises Cancel.
    ''' </summary>
    Private Sub NumComboBox_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        Select Case e.KeyCode
            Case Keys.Up
                System.Windows.Forms.SendKeys.Send("+{TAB}")
            Case Keys.Down
                System.Windows.Forms.SendKeys.Send("{TAB}")
            Case Keys.Enter
                System.Windows.Forms.SendKeys.Send("{TAB}")
            Case Keys.Escape
                Me.Text = _PreText
                RaiseEvent Cancel(Me, EventArgs.Empty)
        End Select

    End Sub

    ''' <summary>
    ''' Overridden with an empty body, so the base ComboBox's work for this call does not run for
    ''' this control.
    ''' </summary>
    Protected Overrides Sub RefreshItem(ByVal index As Integer)

    End Sub

    Protected Overrides Sub SetItemsCore(ByVal items As System.Collections.IList)

    End Sub

End Class
