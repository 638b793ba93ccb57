' Carries one area load: the load value PF, the element range K1F to K2F it applies to, and the
' outline corners in Punkt. TeilLast marks whether the outline is a partial rectangle.
Imports System.Drawing

Public Class AreaFemLoad
	Inherits FemLoad

	Private m_K1F As Integer
	Public Property K1F As Integer
		Get
			Return m_K1F
		End Get
		Set
			m_K1F = Value
		End Set
	End Property

	Private m_K2F As Integer
	Public Property K2F As Integer
		Get
			Return m_K2F
		End Get
		Set
			m_K2F = Value
		End Set
	End Property

	Private m_PF As Double
	Public Property PF As Double
		Get
			Return m_PF
		End Get
		Set
			m_PF = Value
		End Set
	End Property

	''' <summary>
	''' The list is read-only as a property but not as a list: callers add the corners to it in
	''' outline order.
	''' </summary>
	Private m_Punkt As New List(Of PointF)
	Public ReadOnly Property Punkt As List(Of PointF)
		Get
			Return m_Punkt
		End Get
	End Property

	Private m_TeilLast As Boolean
	Public Property TeilLast As Boolean
		Get
			Return m_TeilLast
		End Get
		Set
			m_TeilLast = Value
		End Set
	End Property
End Class
