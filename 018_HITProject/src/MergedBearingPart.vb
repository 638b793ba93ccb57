' Merges consecutive bearing parts into one stretch: L sums their lengths, and Al comes from the
' first part added.
Imports SellaVia

   
Public Class MergedBearingPart

		Private m_l As Measurement.Linear = Measurement.Linear.Create()
		Private m_aL As Measurement.Linear = Measurement.Linear.Create()
		Private m_aR As Measurement.Linear = Measurement.Linear.Create()
		Private m_errors As New BearingPartErrorItem

		Public Sub New()
		End Sub

		Public ReadOnly Property Al() As Measurement.Linear
			Get
				Return m_aL
			End Get
		End Property

		Public ReadOnly Property L() As Measurement.Linear
			Get
				Return m_l
			End Get
		End Property

		Public ReadOnly Property Ar() As Measurement.Linear
			Get
				Return m_aR
			End Get
		End Property

		Public Property Errors() As BearingPartErrorItem
			Get
				Return Me.m_errors
			End Get

			Set(ByVal value As BearingPartErrorItem)
				Me.m_errors = value
			End Set

		End Property

		Public Sub Add(ByVal part As IBearingPart)
			' A zero length marks the first Add. Al is then replaced by a new measurement holding
			' the first part's default-indexer value in mm, so a reference to Al taken earlier
			' keeps the old object. Parts of 300 mm and 200 mm give L = 500 mm.
			If Me.m_l.ValueSI = 0.0R Then
				Me.m_aL = Measurement.Linear.Create(part(Measurement.Linear.mm), Measurement.Linear.mm)
			End If
			Me.m_l.Value(Measurement.Linear.mm) += part.l(Measurement.Linear.mm)
		End Sub
	End Class
