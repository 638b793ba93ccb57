' Dimension line tied to an HTElementPart that also carries an error flag, an error limit and a
' message format. Tag shadows the base Tag and casts the stored object to HTElementPart.
' GetErrorMessage fills the format with the limit, written in the caller's unit, as {0} and a line
' break as {1}.
Imports SellaVia.ViewGraphic
Imports HIT.Project
Imports SellaVia.Measurement

Public Class HTElementDimensionLine
    Inherits vp_Dimensional_Line

    Private m_hasErrors As Boolean
    ''' <summary>
    ''' The limit starts as the value from the argument-less Create() until a caller sets it.
    ''' </summary>
    Private m_errorLimit As Linear = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create()
    Private m_errorMessageFormat As String = String.Empty

    Sub New(ByVal viewPort As vp_Viewport)
        MyBase.New(viewPort)
    End Sub

    Public Shadows Property Tag() As HTElementPart
        Get
            Return CType(MyBase.Tag, HTElementPart)
        End Get
        Set(ByVal value As HTElementPart)
            MyBase.Tag = value
        End Set
    End Property

    Public Property HasErrors() As Boolean
        Get
            Return m_hasErrors
        End Get
        Set(value As Boolean)
            m_hasErrors = value
        End Set
    End Property

    Public Property ErrorLimit() As Linear
        Get
            Return m_errorLimit
        End Get
        Set(ByVal value As Linear)
            m_errorLimit = value
        End Set
    End Property

    ''' <summary>
    ''' The getter is private, so the format can only be set from outside. While the default empty
    ''' format is unchanged, GetErrorMessage returns an empty string.
    ''' </summary>
    Public Property ErrorMessageFormat() As String
        Private Get
            Return m_errorMessageFormat
        End Get
        Set(value As String)
            m_errorMessageFormat = value
        End Set
    End Property

    Public Function GetErrorMessage(ByVal unit As MeasurementUnit(Of Linear)) As String
        Return String.Format(ErrorMessageFormat, ErrorLimit.ToString(unit, True), Environment.NewLine)
    End Function

End Class
