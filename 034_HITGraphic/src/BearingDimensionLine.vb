Imports SellaVia.ViewGraphic
Imports SellaVia.Measurement

''' <summary>
''' Klasse zur Darstellung von Maßen, ähnlich wie vp_Dimensional_Line
''' </summary>
''' <remarks>
''' Die Klasse überschreibt die Klasse vp_Dimensional_Line um eigenschaften
''' die später bei der Beurteilung benötigt warden
''' </remarks>
Public Class BearingDimensionLine
	Inherits vp_Dimensional_Line

	Private m_hasErrors As Boolean
	Private m_errorLimit As Linear = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create
	''' <summary>
	''' Stays empty until set, so GetErrorMessage then returns an empty string.
	''' </summary>
	Private m_errorMessageFormat As String = String.Empty

       ''' <summary>
       ''' The base class receives the viewport unchanged; this class only adds the error limit,
       ''' the error flag and the message format.
       ''' </summary>
       Public Sub New(ByVal viewPort As vp_Viewport)
           MyBase.New(viewPort)
       End Sub

	Public Property HasErrors As Boolean
		Get
			Return Me.m_hasErrors
		End Get
		Set(value As Boolean)
			Me.m_hasErrors = value
		End Set
	End Property

	Public Property ErrorLimit As Linear
		Get
			Return Me.m_errorLimit
		End Get
		Set(value As Linear)
			Me.m_errorLimit = value
		End Set
	End Property

	Public Property ErrorMessageFormat As String
		Private Get
			Return Me.m_errorMessageFormat
		End Get
		Set(value As String)
			Me.m_errorMessageFormat = value
		End Set
	End Property

	Public Function GetErrorMessage(unit As MeasurementUnit(Of Linear)) As String
		' The format gets the limit in the given unit as {0} and a line break as {1}; a higher
		' placeholder index makes String.Format throw a FormatException.
		Return String.Format(Me.ErrorMessageFormat, Me.ErrorLimit.ToString(unit, True),
							 Environment.NewLine)
	End Function
End Class
