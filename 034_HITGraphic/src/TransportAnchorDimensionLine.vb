' Dimension line tied to a TransportAnchorPart, with an error flag, an error limit and a message
' format. The shadowed Tag stores the part in the base Tag and casts it back when read.
' GetErrorMessage fills the format with the limit, written in the unit the caller asks for, as {0}
' and a line break as {1}.
Imports HIT.Project
Imports SellaVia.ViewGraphic
Imports SellaVia.Measurement

Public Class TransportAnchorDimensionLine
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

    Public Shadows Property Tag() As TransportAnchorPart
        Get
            Return CType(MyBase.Tag, TransportAnchorPart)
        End Get
        Set(ByVal value As TransportAnchorPart)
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
    ''' Only the setter is public, so the format is read only inside GetErrorMessage. While the
    ''' empty default is unchanged, the message is an empty string.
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
