''' <summary>
''' Note Load
''' </summary>
Public Class NoteFemLoad : Inherits FemLoad

    ''' <summary>
    ''' NoteNumber is stored without a range check and reads as 0 until set, as do vl, ym and xm.
    ''' </summary>
    Public Property NoteNumber() As Integer
        Get
            Return m_NoteNumber
        End Get
        Set(ByVal value As Integer)
            m_NoteNumber = value
        End Set
    End Property
    Private m_NoteNumber As Integer

    Public Property vl() As Double
        Get
            Return m_vl
        End Get
        Set(ByVal value As Double)
            m_vl = value
        End Set
    End Property
    Private m_vl As Double

    Public Property ym() As Double
        Get
            Return m_ym
        End Get
        Set(ByVal value As Double)
            m_ym = value
        End Set
    End Property
    Private m_ym As Double

    Public Property xm() As Double
        Get
            Return m_xm
        End Get
        Set(ByVal value As Double)
            m_xm = value
        End Set
    End Property
    Private m_xm As Double

    ''' <summary>
    ''' Leaves every value at its default: LoadCase 1 and empty texts from FemLoad, and 0 for the
    ''' four properties here.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
