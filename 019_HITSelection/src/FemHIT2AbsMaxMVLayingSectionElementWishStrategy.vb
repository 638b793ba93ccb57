' Narrows the elements chosen by the base strategy to preferred HIT2 types given as
' regular-expression patterns. After the base lookup, each HIT2 selectable gets the sort order
' and, as its current element, the first entry matching the earliest pattern that matches
' anything. Its element list is then rebuilt to hold only matching entries, in pattern order. If
' any entry ends up with no elements, the whole result becomes Nothing, as when nothing was found.
' Regex.Match succeeds on a match anywhere in the type string, so unanchored patterns also match
' substrings.
Imports HIT.Contract
Imports HIT.Contract.Sc
Imports System.Text.RegularExpressions

<Serializable>
Public Class FemHIT2AbsMaxMVLayingSectionElementWishStrategy
    Inherits FemHIT2AbsMaxMVLayingSectionStrategy

    Private _wishElementHIT1Type As String
    Private _wishElementHIT2Typs As List(Of String)
    Private _SpecialSortOrder As ESpecialSortOrder

    Public Property SpecialSortOrder() As ESpecialSortOrder
        Get
            Return _SpecialSortOrder
        End Get
        Set(ByVal Value As ESpecialSortOrder)
            _SpecialSortOrder = Value
        End Set
    End Property

    Public Sub New(ByVal serviceContainer As IServiceProvider, ByVal femBearing As SellaVia.FEM.FemBearing, ByVal sync As GeoFEMSynchronization, ByVal wishElementHIT2Typs As List(Of String), ByVal wishElementHIT1Type As String)
        MyBase.New(serviceContainer, femBearing, sync)
        _wishElementHIT2Typs = wishElementHIT2Typs
        _wishElementHIT1Type = wishElementHIT1Type
    End Sub


    Protected Overrides Sub CreateElementList()
        MyBase.CreateElementList()

        If Not m_ElementList Is Nothing AndAlso m_ElementList.OfType(Of ISelectableHitElement(Of IHit2Element))().Any() Then

            For Each Elem As ISelectableHitElement(Of IHit2Element) In m_ElementList
                Elem.SpecialSortOrder = SpecialSortOrder
                Dim El As IHit2Element = Nothing
                ' Pattern order is priority: the first pattern with any hit wins, and within it
                ' the first matching entry.
                For Each wishEl As String In _wishElementHIT2Typs
                    ' Local copy for capture by the lambda below.
                    Dim wishElement As String = wishEl

                    El = Elem.ElementList.Where(Function(n) System.Text.RegularExpressions.Regex.Match(n.Type, wishElement).Success).FirstOrDefault()
                    If Not El Is Nothing Then Exit For
                Next
                ' With no match, the element chosen by the base lookup is kept.
                If Not El Is Nothing Then
                    Elem.Element = El
                End If
            Next

            For Each Elem As ISelectableHitElement(Of IHit2Element) In m_ElementList
                Dim newElementList As New List(Of IHit2Element)()

                ' The filtered list follows wish-list order; a type that matches several patterns
                ' is added once, for the first of them.
                For Each wishEl As String In _wishElementHIT2Typs
                    Dim wishElement As String = wishEl
                    ' ToList runs before AddRange, so Contains sees only entries added for earlier
                    ' patterns; entries matching no pattern are dropped.
                    newElementList.AddRange(Elem.ElementList.Where(Function(n) System.Text.RegularExpressions.Regex.Match(n.Type, wishElement).Success AndAlso Not newElementList.Contains(n)).ToList())
                Next
                Elem.ElementList.Clear()
                Elem.ElementList.AddRange(newElementList)
            Next

            ' An empty list here means no entry type matched any pattern.
            If m_ElementList.Where(Function(n) n.ElementList.Count() = 0).Any() Then
                m_ElementList = Nothing
            End If

        End If

    End Sub

End Class
