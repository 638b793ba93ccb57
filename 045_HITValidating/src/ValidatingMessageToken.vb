' Tokens link a validation message to the name of the property it concerns. The index subclass
' also stores a position within a collection property. Neither exposes a way to change its values
' after construction.
Imports HIT.Contract

''' <summary>
''' Provides a common validating-token.
''' </summary>
Public Class ValidatingMessageToken
    Implements IValidatingMessageToken

    Private _PropertyChangedName As String = String.Empty
    Public ReadOnly Property PropertyChangedName As String Implements IValidatingMessageToken.PropertyChangedName
        Get
            Return _PropertyChangedName
        End Get
    End Property

    Public Sub New(ByVal propertyChangedName As String)
        _PropertyChangedName = propertyChangedName
    End Sub
End Class

''' <summary>
''' Provides a validating-token which may be used inside of collections.
''' </summary>
Public Class ValidatingMessageIndexToken
    Inherits ValidatingMessageToken
    Implements IValidatingMessageIndexToken

    ''' <summary>
    ''' ValidatingKernelBase treats a negative index as "no index" and attaches the plain token
    ''' instead, so -1 matches that convention.
    ''' </summary>
    Private _Index As Integer = -1
    Public ReadOnly Property Index As Integer Implements IValidatingMessageIndexToken.Index
        Get
            Return _Index
        End Get
    End Property

    Public Sub New(ByVal propertyChangedName As String, ByVal index As Integer)
        MyBase.New(propertyChangedName)
        _Index = index
    End Sub
End Class
