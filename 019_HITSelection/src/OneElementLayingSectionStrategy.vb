' Wraps one already chosen element as a laying strategy: GetElementList returns it alone, moved so
' that it starts at zero with its length unchanged, and no static forces are reported.
Imports HIT
Imports HIT.Contract

Public Class OneElementLayingSectionStrategy
    Implements ILayingSectionStrategy

    Private _element As ISelectableHitElement

    Public Sub New(ByVal element As ISelectableHitElement)
        Me._element = DirectCast(element.Clone, ISelectableHitElement)
    End Sub

    Public Property Direction As String _
        Implements ILayingSectionStrategy.Direction
    Public ReadOnly Property StaticForces As IStaticForces _
        Implements ILayingSectionStrategy.StaticForces
        Get
            Return Nothing
        End Get
    End Property

    Public Property BearingProperties As IBearingProperties Implements ILayingSectionStrategy.BearingProperties

    Public Function GetElementList() As List(Of ISelectableHitElement) _
        Implements ILayingSectionStrategy.GetElementList
        ' An element at 300 to 1100 becomes 0 to 800; repeated calls return the same instance with
        ' the same span.
        Dim lenght As Double = _element.xEnd - _element.xStart
        _element.xStart = 0
        _element.xEnd = lenght
        Dim retval As New List(Of ISelectableHitElement)
        retval.Add(_element)
        Return retval
    End Function
End Class
