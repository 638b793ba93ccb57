Imports System.Globalization

Namespace Global

    ''' <summary>
    ''' Evaluates a formula: numbers written in the current culture, + - * / (also × ÷ −), ^ for
    ''' powers, parentheses and a leading minus. Setting Formular (or Formula) evaluates it; a
    ''' formula that cannot be read sets IsError and gives the Result 0.
    ''' </summary>
    Public Class ADFormularParser
        Implements SellaVia.Math.IMathFormulaParser

        ''' <summary>The parser shared by the program.</summary>
        Public Shared ReadOnly Property Obj As New ADFormularParser

        ''' <summary>
        ''' The text last assigned, never Nothing; Result, IsError and IsOneValue always describe
        ''' this text, because every assignment re-evaluates it at once.
        ''' </summary>
        Private mFormula As String = String.Empty
        Private mResult As Double
        Private mIsError As Boolean
        Private mIsOneValue As Boolean
        ''' <summary>
        ''' Read position into mFormula, shared by all the recursive-descent functions below; each
        ''' consumes characters by advancing it, and Evaluate resets it to 0 before every run.
        ''' </summary>
        Private mPos As Integer

        Public Property Formular As String
            Get
                Return mFormula
            End Get
            Set(value As String)
                ' Nothing is treated as an empty formula, which Primary rejects because it scans
                ' no digits, so it ends with IsError True and Result 0.
                mFormula = If(value, String.Empty)
                Evaluate()
            End Set
        End Property

        ''' <summary>
        ''' Reads and writes the same state as Formular. On the shared Obj, a formula set by one
        ''' caller is replaced by the next caller's, so setting it and reading Result must not
        ''' interleave between callers.
        ''' </summary>
        Public Property Formula As String Implements SellaVia.Math.IMathFormulaParser.Formula
            Get
                Return Formular
            End Get
            Set(value As String)
                Formular = value
            End Set
        End Property

        Public ReadOnly Property Result As Double Implements SellaVia.Math.IMathFormulaParser.Result
            Get
                Return mResult
            End Get
        End Property

        Public ReadOnly Property IsError As Boolean Implements SellaVia.Math.IMathFormulaParser.IsError
            Get
                Return mIsError
            End Get
        End Property

        ''' <summary>True when the formula is a single number without any operation.</summary>
        Public ReadOnly Property IsOneValue As Boolean
            Get
                Return mIsOneValue
            End Get
        End Property

        Private Sub Evaluate()
            mPos = 0
            mIsError = False
            Try
                Dim value = Expression()
                SkipBlanks()
                ' Text left after the top expression, such as the "e3" of "5e3" or a stray ")",
                ' makes the formula unreadable. So does an infinite or NaN value such as 1/0.
                ' Throwing here sends all these cases to the Catch.
                If mPos < mFormula.Length OrElse Double.IsNaN(value) OrElse Double.IsInfinity(value) Then Throw New FormatException()
                mResult = value
                Dim plain As Double
                ' Set only for a valid formula whose trimmed text also parses as one number, so
                ' "-5" or " 12 " count, but "2+3" or "(5)" do not.
                mIsOneValue = Double.TryParse(mFormula.Trim(), NumberStyles.Float, CultureInfo.CurrentCulture, plain)
            Catch ex As FormatException
                ' Only FormatException is caught here. Result is forced to 0, so a caller that
                ' reads it without checking IsError gets 0 rather than a partial value.
                mIsError = True
                mIsOneValue = False
                mResult = 0
            End Try
        End Sub

        Private Sub SkipBlanks()
            While mPos < mFormula.Length AndAlso Char.IsWhiteSpace(mFormula(mPos))
                mPos += 1
            End While
        End Sub

        ''' <summary>The next operator character, with the typographic signs read as + - * /.</summary>
        Private Function Peek() As Char
            SkipBlanks()
            ' ChrW(0) marks the end of the input; it matches no operator, so every loop and the
            ' ")" check in Primary stop there.
            If mPos >= mFormula.Length Then Return ChrW(0)
            Select Case mFormula(mPos)
                Case "×"c : Return "*"c
                Case "÷"c : Return "/"c
                Case "−"c : Return "-"c
                Case Else : Return mFormula(mPos)
            End Select
        End Function

        ' expression := term { (+|-) term }
        Private Function Expression() As Double
            Dim value = Term()
            Do
                ' Operators are consumed left to right, so 10-3-2 gives (10-3)-2 = 5.
                Dim c = Peek()
                If c = "+"c Then
                    mPos += 1 : value += Term()
                ElseIf c = "-"c Then
                    mPos += 1 : value -= Term()
                Else
                    Return value
                End If
            Loop
        End Function

        ' term := unary { (*|/) unary }
        Private Function Term() As Double
            Dim value = Unary()
            Do
                Dim c = Peek()
                ' Left-associative like Expression: 8/2/2 gives (8/2)/2 = 2. A division by zero
                ' yields Infinity here, which Evaluate then turns into an error.
                If c = "*"c Then
                    mPos += 1 : value *= Unary()
                ElseIf c = "/"c Then
                    mPos += 1 : value /= Unary()
                Else
                    Return value
                End If
            Loop
        End Function

        ' unary := (+|-) unary | power ; so -2^2 is -(2^2)
        Private Function Unary() As Double
            Dim c = Peek()
            If c = "-"c Then
                mPos += 1
                ' The recursion lets signs stack, so "--3" gives 3.
                Return -Unary()
            ElseIf c = "+"c Then
                mPos += 1
                Return Unary()
            End If
            Return Power()
        End Function

        ' power := primary [ ^ unary ] ; right-associative
        Private Function Power() As Double
            Dim value = Primary()
            If Peek() = "^"c Then
                mPos += 1
                ' The exponent is read by Unary, which comes back here through Power. So 2^3^2
                ' gives 2^9 = 512 and 2^-1 gives 0.5, while -2^2 gives -4 because the sign is
                ' taken before the base.
                Return System.Math.Pow(value, Unary())
            End If
            Return value
        End Function

        ' primary := number | ( expression )
        Private Function Primary() As Double
            Dim c = Peek()
            If c = "("c Then
                mPos += 1
                Dim value = Expression()
                ' A missing ")", as in "(1+2", is an error rather than an implied close.
                If Peek() <> ")"c Then Throw New FormatException()
                mPos += 1
                Return value
            End If
            Dim separator = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Dim start = mPos
            ' Only digits and the culture's decimal separator are scanned, so group separators,
            ' exponents and signs end the number. With a "," separator, "2,5*2" reads 2,5 and
            ' yields 5.
            While mPos < mFormula.Length AndAlso (Char.IsDigit(mFormula(mPos)) OrElse String.CompareOrdinal(mFormula, mPos, separator, 0, separator.Length) = 0)
                mPos += If(Char.IsDigit(mFormula(mPos)), 1, separator.Length)
            End While
            Dim number As Double
            ' A scan that takes in no characters is an error, and so is one that TryParse rejects,
            ' such as "1.2.3" under a "." culture.
            If mPos = start OrElse Not Double.TryParse(mFormula.Substring(start, mPos - start), NumberStyles.AllowDecimalPoint, CultureInfo.CurrentCulture, number) Then
                Throw New FormatException()
            End If
            Return number
        End Function
    End Class

End Namespace
