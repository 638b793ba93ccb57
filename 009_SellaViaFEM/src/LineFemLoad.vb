''' <summary>
''' Line Load
''' </summary>
Public Class LineFemLoad : Inherits FemLoad

    ''' <summary>
    ''' K1L and K2L are plain integers with no range or order check. Like every field in this class
    ''' they read as 0 until set, because no backing field has an initializer.
    ''' </summary>
    Public Property K1L() As Integer
        Get
            Return m_K1L
        End Get
        Set(ByVal value As Integer)
            m_K1L = value
        End Set
    End Property
    Private m_K1L As Integer

    Public Property K2L() As Integer
        Get
            Return m_K2L
        End Get
        Set(ByVal value As Integer)
            m_K2L = value
        End Set
    End Property
    Private m_K2L As Integer

    ''' <summary>
    ''' PL, mtx and mty are stored as given; nothing in this class relates them to each other or to
    ''' the node numbers.
    ''' </summary>
    Public Property PL() As Double
        Get
            Return m_PL
        End Get
        Set(ByVal value As Double)
            m_PL = value
        End Set
    End Property
    Private m_PL As Double

    Public Property mtx() As Double
        Get
            Return m_mtx
        End Get
        Set(ByVal value As Double)
            m_mtx = value
        End Set
    End Property
    Private m_mtx As Double

    Public Property mty() As Double
        Get
            Return m_mty
        End Get
        Set(ByVal value As Double)
            m_mty = value
        End Set
    End Property
    Private m_mty As Double


    ''' <summary>
    ''' NoteStep is stored without any check against zero or negative values.
    ''' </summary>
    Public Property NoteStep() As Integer
        Get
            Return m_NoteStep
        End Get
        Set(ByVal value As Integer)
            m_NoteStep = value
        End Set
    End Property
    Private m_NoteStep As Integer


    ''' <summary>
    ''' xA, yA, xE and yE are four independent Doubles; nothing here derives them from K1L or K2L or
    ''' checks them against one another.
    ''' </summary>
    Public Property xA() As Double
        Get
            Return m_xA
        End Get
        Set(ByVal value As Double)
            m_xA = value
        End Set
    End Property
    Private m_xA As Double

    Public Property yA() As Double
        Get
            Return m_yA
        End Get
        Set(ByVal value As Double)
            m_yA = value
        End Set
    End Property
    Private m_yA As Double

    Public Property xE() As Double
        Get
            Return m_xE
        End Get
        Set(ByVal value As Double)
            m_xE = value
        End Set
    End Property
    Private m_xE As Double

    Public Property yE() As Double
        Get
            Return m_yE
        End Get
        Set(ByVal value As Double)
            m_yE = value
        End Set
    End Property
    Private m_yE As Double

    ''' <summary>
    ''' Sets nothing itself, so a new instance has LoadCase 1 and empty texts from FemLoad and zero
    ''' for everything else.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
