''' <summary>
''' Contract for a parser that takes a formula string and exposes its numeric result and an error
''' flag.
''' </summary>
Public Interface IMathFormulaParser
    Property Formula() As String
    ReadOnly Property Result() As Double
    ReadOnly Property IsError() As Boolean
End Interface
