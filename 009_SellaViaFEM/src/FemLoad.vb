''' <summary>
''' Abstract base for NoteFemLoad and LineFemLoad that holds their shared load-case number, which
''' starts at 1, and a text and short text, which start empty. Its properties only store and return
''' values, and it declares no abstract members.
''' </summary>
Public MustInherit Class FemLoad

    Public Property LoadCase() As Integer
        Get
            Return m_LoadCase
        End Get
        Set(ByVal value As Integer)
            m_LoadCase = value
        End Set
    End Property
    Private m_LoadCase As Integer = 1


    Public Property Text() As String
        Get
            Return m_Text
        End Get
        Set(ByVal value As String)
            m_Text = value
        End Set
    End Property
    Private m_Text As String = String.Empty


    Public Property ShortText() As String
        Get
            Return m_ShortText
        End Get
        Set(ByVal value As String)
            m_ShortText = value
        End Set
    End Property
    Private m_ShortText As String = String.Empty

End Class
