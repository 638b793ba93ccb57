Imports System.ComponentModel
Imports System.Globalization
Imports System.Threading
Imports SellaVia.Measurement
Imports SellaVia.Windows

Public Class FormulaParserTests

    Private Shared Function Evaluate(formula As String) As ADFormularParser
        ' The parser comes from the shared Obj property; assigning Formular evaluates it, and the
        ' tests read Result, IsError and IsOneValue straight after.
        Dim parser = ADFormularParser.Obj
        parser.Formular = formula
        Return parser
    End Function

    <Fact>
    Public Sub NestedParentheses_AreEvaluatedInsideOut()
        ' 4 - 1 = 3, then 3 + 3 = 6, then 2 * 6 / 3 = 4; IsOneValue is false because the text is
        ' an expression, not a lone number.
        Dim p = Evaluate("2 * (3 + (4 - 1)) / 3")
        Assert.False(p.IsError)
        Assert.False(p.IsOneValue)
        Assert.Equal(4.0, p.Result, 9)
    End Sub

    <Fact>
    Public Sub Power_BindsTighterThanProductAndGroupsToTheRight()
        ' 3^2 = 9 is taken first, 2^9 = 512, times 2 gives 1024; grouping to the left would give
        ' (2^3)^2 = 64 and 128.
        Assert.Equal(2 * 512.0, Evaluate("2*2^3^2").Result, 9)
    End Sub

    <Fact>
    Public Sub UnaryMinus_AppliesAfterThePower()
        ' The minus negates 2^2 = 4, giving -4 rather than (-2)^2 = 4; after an operator it is
        ' still read as a sign, so 3*-2 is -6.
        Assert.Equal(-4.0, Evaluate("-2^2").Result, 9)
        Assert.Equal(-6.0, Evaluate("3*-2").Result, 9)
    End Sub

    <Fact>
    Public Sub BadInput_SetsTheErrorFlag()
        ' An unclosed parenthesis, two numbers with no operator and a division by zero each set
        ' IsError, and a failed parse leaves Result at 0.
        Dim p = Evaluate("2*(3+")
        Assert.True(p.IsError)
        Assert.Equal(0.0, p.Result)
        Assert.True(Evaluate("4 4").IsError)
        Assert.True(Evaluate("1/0").IsError)
    End Sub

    <Fact>
    Public Sub Numbers_AreReadInTheCurrentCulture()
        ' The culture is saved and restored in Finally, so a failing assert cannot leave de-DE on
        ' the thread for later tests.
        Dim culture = Thread.CurrentThread.CurrentCulture
        Try
            Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
            ' Under de-DE the comma is the decimal separator: 1,5 * 2 = 3, and 1,5 alone is one
            ' value.
            Assert.Equal(3.0, Evaluate("1,5*2").Result, 9)
            Assert.True(Evaluate("1,5").IsOneValue)
        Finally
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    ''' <summary>A NumEdit whose validation the test can run as leaving the box would.</summary>
    Private Class TestNumEdit
        Inherits NumEdit
        Public Function Validate() As Boolean
            ' A fresh CancelEventArgs goes through OnValidating; validation passes when no handler
            ' set Cancel.
            Dim e As New CancelEventArgs()
            OnValidating(e)
            Return Not e.Cancel
        End Function
        ''' <summary>The user's edit: entering the box, typing, then a click inside it to place the caret.</summary>
        Public Sub TypeThenClick(typed As String)
            ' OnEnter comes first so the box records its text on entry; the click after typing
            ' must not replace that baseline.
            OnEnter(EventArgs.Empty)
            Text = typed
            Modified = True
            OnClick(EventArgs.Empty)
        End Sub
    End Class

    <Fact>
    Public Sub NumEdit_ReplacesAFormulaByItsValue()
        Dim culture = Thread.CurrentThread.CurrentCulture
        Try
            Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
            ' The invariant culture fixes the number format of the written "7"; validating
            ' replaces 2*3+1 by its value, reports no error and raises AfterChanged.
            Using box As New TestNumEdit With {.RangeOfValue = NumEdit.RangeValue.Num_Real, .Text = "2*3+1"}
                Dim changed = False
                AddHandler box.AfterChanged, Sub() changed = True
                Assert.True(box.Validate())
                Assert.Equal("7", box.Text)
                Assert.True(box.NotError)
                Assert.True(changed)
            End Using
        Finally
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub NumEdit_AClickInsideAfterTypingKeepsTheTextOnEntryAsBaseline()
        Using box As New TestNumEdit With {.RangeOfValue = NumEdit.RangeValue.Num_Integer, .Text = "5"}
            Dim changed = False
            AddHandler box.AfterChanged, Sub() changed = True
            ' The text on entry is 5 and the typed text 7, so validation must still see a change
            ' after the click.
            box.TypeThenClick("7")
            Assert.True(box.Validate())
            Assert.True(changed)
        End Using
    End Sub

    ''' <summary>A whole-number NumEditNL whose key handling the test can run as typing would.</summary>
    Private Class TestNumEditNL
        Inherits NumEditNL
        Public Function Accepts(key As Char) As Boolean
            ' The key goes through OnKeyPress; Handled set means the box rejected it.
            Dim e As New System.Windows.Forms.KeyPressEventArgs(key)
            OnKeyPress(e)
            Return Not e.Handled
        End Function
    End Class

    <Fact>
    Public Sub NumEditNL_TakesTheMinusThatStartsANegativeWholeNumber()
        Using box As New TestNumEditNL With {.ValueType = NumEditNL.EditType.int}
            ' A minus can start a negative whole number, while a letter is refused.
            Assert.True(box.Accepts("-"c))
            Assert.False(box.Accepts("x"c))
        End Using
    End Sub

    <Fact>
    Public Sub NumEdit_ReadsAValueWithAUnitInItsOwnUnit()
        Dim culture = Thread.CurrentThread.CurrentCulture
        Try
            Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
            ' The box's unit is metres: the text keeps "25 cm" as typed while Value is 25 cm
            ' converted, 0.25.
            Using box As New TestNumEdit With {.RangeOfValue = NumEdit.RangeValue.Varia, .Unit = Linear.m, .Text = "25 cm"}
                Assert.True(box.Validate())
                Assert.Equal("25 cm", box.Text)
                Assert.Equal("0.25", box.Value)
            End Using
        Finally
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub
End Class
