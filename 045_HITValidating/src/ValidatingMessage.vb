Imports HIT.Contract

''' <summary>
''' Holds one validation message: its ID and Status are fixed by the constructors, while Text and
''' Token can be changed afterwards through their setters.
''' </summary>
Public Class ValidatingMessage : Implements IValidatingMessage

#Region "Fields"
    Private _ID As String = String.Empty
    ''' <summary>
    ''' These defaults are always overwritten, because both constructors set every field except
    ''' the token.
    ''' </summary>
    Private _Status As Contract.Status = Contract.Status.Errormessage
    Private _Text As String = String.Empty
    ''' <summary>
    ''' Neither constructor sets the token, so it stays Nothing until a caller assigns it through
    ''' the Token property.
    ''' </summary>
    Private _Token As IValidatingMessageToken = Nothing
#End Region


#Region "Properties"
    Public ReadOnly Property ID As String Implements IValidatingMessage.ID
        Get
            Return _ID
        End Get
    End Property
    Public ReadOnly Property Status As Contract.Status Implements IValidatingMessage.Status
        Get
            Return _Status
        End Get
    End Property
    ''' <summary>
    ''' Text is the only one of the three constructor values that can be replaced later.
    ''' </summary>
    Public Property Text As String Implements IValidatingMessage.Text
        Get
            Return _Text
        End Get
        Set(value As String)
            _Text = value
        End Set
    End Property
#End Region


#Region "Constructors"
    Public Sub New(ByVal id As String, ByVal status As Contract.Status)
        ' With no text given, the ID is used as the text.
        Me.New(id, status, id)
    End Sub
    ''' <summary>
    ''' Arguments are stored as given with no checks, so passing Nothing for id or text replaces the
    ''' String.Empty defaults with Nothing.
    ''' </summary>
    Public Sub New(ByVal id As String, ByVal status As Contract.Status, ByVal text As String)
        _ID = id
        _Status = status
        _Text = text
    End Sub

#End Region

    Public Property Token() As IValidatingMessageToken Implements IValidatingMessage.Token
        Get
            Return _Token
        End Get
        Set(value As IValidatingMessageToken)
            _Token = value
        End Set
    End Property
End Class
