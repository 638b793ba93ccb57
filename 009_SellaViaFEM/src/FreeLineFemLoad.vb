''' <summary>
''' Holds a straight line load placed by coordinates rather than by mesh nodes: start point xA/yA,
''' end point xE/yE, length l, intensity q, and a Direction string. FemModeling.SetFreeLineLoad
''' fills it and derives the end point from Direction and l.
''' </summary>
Public Class FreeLineFemLoad
	Inherits FemLoad

	Private m_Direction As String
	Public Property Direction As String
		Get
			Return m_Direction
		End Get
		Set
			m_Direction = Value
		End Set
	End Property

	Private m_xA As Double
	Public Property xA As Double
		Get
			Return m_xA
		End Get
		Set
			m_xA = Value
		End Set
	End Property

	Private m_yA As Double
	Public Property yA As Double
		Get
			Return m_yA
		End Get
		Set
			m_yA = Value
		End Set
	End Property

	Private m_xE As Double
	Public Property xE As Double
		Get
			Return m_xE
		End Get
		Set
			m_xE = Value
		End Set
	End Property

	Private m_yE As Double
	Public Property yE As Double
		Get
			Return m_yE
		End Get
		Set
			m_yE = Value
		End Set
	End Property

	Private m_q As Double
	Public Property q As Double
		Get
			Return m_q
		End Get
		Set
			m_q = Value
		End Set
	End Property

	Private m_l As Double
	Public Property l As Double
		Get
			Return m_l
		End Get
		Set
			m_l = Value
		End Set
	End Property
End Class
