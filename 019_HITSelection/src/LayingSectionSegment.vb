Imports HIT.Contract

''' <summary>
''' A stretch of a laying section (xStart to xEnd along the section) with the elements laid in it,
''' their totals and the token of its check.
''' </summary>
<Serializable()>
Public Class LayingSectionSegment
    Implements ILayingSectionSegment

    Public Property xStart As Double Implements ILayingSectionSegment.xStart
    Public Property xEnd As Double Implements ILayingSectionSegment.xEnd

    Public ReadOnly Property Length As Double Implements ILayingSectionSegment.Length
        Get
            Return xEnd - xStart
        End Get
    End Property

    Public ReadOnly Property ElementList As New List(Of ISelectableHitElement) Implements ILayingSectionSegment.ElementList
    Public ReadOnly Property SumElementList As New List(Of IHitSumElements) Implements ILayingSectionSegment.SumElementList
    Public Property Token As ILayingSectionToken Implements ILayingSectionSegment.Token
End Class

''' <summary>
''' The token of a laying section split into segments, in the order they lie along it.
''' </summary>
<Serializable()>
Public Class LayingSectionSegmentListToken
    Inherits List(Of ILayingSectionSegment)
    Implements ILayingSectionSegmentListToken
End Class
