' Immutable pair of a subject string and an arbitrary value, both fixed by the constructor and
' exposed read-only, with no check for null or empty input.
Imports HIT.Contract

Public Class MessageSubjectValue
    Implements IMessageSubjectValue

    Private _Subject As String
    Public ReadOnly Property Subject As String Implements IMessageSubjectValue.Subject
        Get
            Return _Subject
        End Get
    End Property

    Private _Value As Object
    Public ReadOnly Property Value As Object Implements IMessageSubjectValue.Value
        Get
            Return _Value
        End Get
    End Property

    Public Sub New(subject As String, value As Object)
        _Subject = subject
        _Value = value
    End Sub

End Class
