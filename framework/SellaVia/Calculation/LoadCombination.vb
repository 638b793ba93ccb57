Namespace Calculation

    ''' <summary>
    ''' A combination rule of load cases. Setting Formular expands it into CombinationsList, the
    ''' single sums it stands for: "+" adds, "?" adds a part that may also be left out, "|" takes
    ''' at most one of its alternatives, "a*X" factors, "L2:L4" is "L2?L3?L4", "()" is nothing.
    ''' "1.35*L1+1.5*(L2|L3)" gives "1.35*L1+1.5*L2", "1.35*L1+1.5*L3" and "1.35*L1".
    ''' </summary>
    Public Class LoadCombination

        ''' <summary>
        ''' _Formular and _Pos are the shared state of the recursive parse: every reading function
        ''' advances _Pos past what it consumes.
        ''' </summary>
        Private _Formular As String = String.Empty
        Private ReadOnly _CombinationsList As New List(Of String)
        Private _Pos As Integer

        Public Property Formular As String
            Get
                Return _Formular
            End Get
            Set(value As String)
                _Formular = value
                ' The cursor and the list are reset so that each assignment parses the new formula
                ' from its start.
                _Pos = 0
                _CombinationsList.Clear()
                For Each terms As List(Of String) In Alternatives()
                    ' An alternative that kept no terms, such as the empty choice added by "|", is
                    ' written as "0".
                    _CombinationsList.Add(If(terms.Count = 0, "0", String.Join("+", terms)))
                Next
                ' Parsing stops at the first character no rule accepts, so anything left over,
                ' such as a stray ")", is rejected here.
                If Peek() <> Nothing Then Throw New FormatException(String.Format("Unexpected '{0}' in {1}", Peek(), value))
            End Set
        End Property

        Public ReadOnly Property CombinationsList As List(Of String)
            Get
                Return _CombinationsList
            End Get
        End Property

        ''' <summary>
        ''' Skips white space by moving _Pos past it, so callers may step over the returned
        ''' character with _Pos += 1; at the end it returns the null character.
        ''' </summary>
        Private Function Peek() As Char
            While _Pos < _Formular.Length AndAlso Char.IsWhiteSpace(_Formular(_Pos))
                _Pos += 1
            End While
            Return If(_Pos < _Formular.Length, _Formular(_Pos), Nothing)
        End Function

        Private Function Alternatives() As List(Of List(Of String))
            Dim result As List(Of List(Of String)) = Sum()
            If Peek() <> "|"c Then Return result
            While Peek() = "|"c
                _Pos += 1
                result.AddRange(Sum())
            End While
            ' After a "|" chain, one empty alternative is added so that none of the choices may be
            ' taken: "L2|L3" gives [[L2],[L3],[]].
            result.Add(New List(Of String))
            Return result
        End Function

        Private Function Sum() As List(Of List(Of String))
            Dim result As List(Of List(Of String)) = Product()
            ' Products are folded left to right, so "L1+L2?L3" joins L1 with L2 first and then
            ' joins that result with an optional L3.
            While Peek() = "+"c OrElse Peek() = "?"c
                Dim mayBeLeftOut As Boolean = Peek() = "?"c
                _Pos += 1
                result = Join(result, Product(), mayBeLeftOut)
            End While
            Return result
        End Function

        ''' <summary>
        ''' Pairs every left alternative with every right one; with mayBeLeftOut, an empty
        ''' alternative is added to right first, so [[L1]] and [[L2]] give [[L1,L2],[L1]].
        ''' </summary>
        Private Shared Function Join(left As List(Of List(Of String)), right As List(Of List(Of String)), mayBeLeftOut As Boolean) As List(Of List(Of String))
            If mayBeLeftOut Then right.Add(New List(Of String))
            Return (From l In left From r In right Select l.Concat(r).ToList()).ToList()
        End Function

        ''' <summary>Factors, then a load case, a range or a group; the factors go to each term.</summary>
        Private Function Product() As List(Of List(Of String))
            ' Factors accumulate as text: "1.5*2*L1" leaves factor "1.5*2*" before L1 is read.
            Dim factor As String = String.Empty
            Dim result As List(Of List(Of String))
            Do
                Dim c As Char = Peek()
                If c = "("c Then
                    _Pos += 1
                    ' "()" yields one empty alternative, so it adds nothing to a sum and drops out
                    ' of any product.
                    result = If(Peek() = ")"c, New List(Of List(Of String)) From {New List(Of String)}, Alternatives())
                    If Peek() <> ")"c Then Throw New FormatException("Missing ')' in " & _Formular)
                    _Pos += 1
                    Exit Do
                ElseIf c = "L"c Then
                    _Pos += 1
                    Dim first As Integer = Number()
                    Dim last As Integer = first
                    If Peek() = ":"c Then
                        _Pos += 1
                        ' The second "L" of a range is optional, so "L2:4" equals "L2:L4".
                        If Peek() = "L"c Then _Pos += 1
                        last = Number()
                    End If
                    result = New List(Of List(Of String)) From {New List(Of String) From {"L" & first}}
                    ' Only the first case of a range is required: L2:L4 gives
                    ' [[L2,L3,L4],[L2,L3],[L2,L4],[L2]]; with last below first, only L2 remains.
                    For i As Integer = first + 1 To last
                        result = Join(result, New List(Of List(Of String)) From {New List(Of String) From {"L" & i}}, True)
                    Next
                    Exit Do
                ElseIf Char.IsDigit(c) OrElse c = "."c Then
                    Dim start As Integer = _Pos
                    ' Both "." and "," are accepted inside a factor, and the text is copied as
                    ' written.
                    While _Pos < _Formular.Length AndAlso (Char.IsDigit(_Formular(_Pos)) OrElse _Formular(_Pos) = "."c OrElse _Formular(_Pos) = ","c)
                        _Pos += 1
                    End While
                    factor &= _Formular.Substring(start, _Pos - start) & "*"
                    If Peek() <> "*"c Then Throw New FormatException("Missing '*' after a factor in " & _Formular)
                    _Pos += 1
                Else
                    Throw New FormatException(String.Format("Unexpected '{0}' in {1}", c, _Formular))
                End If
            Loop
            ' The factor is put in front of each term: "1.5*" on [[L2],[L3],[]] gives
            ' [[1.5*L2],[1.5*L3],[]].
            Return result.Select(Function(v) v.Select(Function(t) factor & t).ToList()).ToList()
        End Function

        Private Function Number() As Integer
            Dim start As Integer = _Pos
            While _Pos < _Formular.Length AndAlso Char.IsDigit(_Formular(_Pos))
                _Pos += 1
            End While
            ' No digits after "L" makes Integer.Parse fail on an empty string with a
            ' FormatException, and too many digits overflow.
            Return Integer.Parse(_Formular.Substring(start, _Pos - start))
        End Function

    End Class

End Namespace
