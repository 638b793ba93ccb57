' Builds one ordered list of HIT2 elements. ZVX and ZDX elements are split by whether they have
' compound shear brackets. Each of these groups, and the MVX family, is ranked by a weighted
' cost/building-physics score. Within each block, elements whose Type contains "SK" move to the
' end. FK elements come last in input order, and elements of any other MainType are left out.
Imports HIT.Contract

Public Class SortPriceAndBuildingPhysics

    ''' <summary>
    ''' Sortierreihenfolge unwichtig
    ''' </summary>
    Public Function GetSortedList(hit2 As IEnumerable(Of IHit2Element), specialSortOrder As ESpecialSortOrder) As List(Of IHit2Element)
        ' In the score, expense weighs double. For example, 10 and 5 give 2*10+5=25, while 5 and
        ' 12 give 22, so the second element sorts first.
        Dim percXExpensiveMutiplier As Double = 2
        'gleiche Sortierreihenfolge für alle 
        Dim Elements1 As List(Of IHit2Element) = (From n In hit2 Where n.MainType = "ZVX" AndAlso n.Data.CompoundShearBrackets > 0
                                                  Order By percXExpensiveMutiplier * n.Costs.PercentExpensive + n.BuildingPhysics.PercentDifference).ToList
        Dim Elements2 As List(Of IHit2Element) = (From n In hit2 Where n.MainType = "ZVX" AndAlso n.Data.CompoundShearBrackets = 0
                                                  Order By percXExpensiveMutiplier * n.Costs.PercentExpensive + n.BuildingPhysics.PercentDifference).ToList

        Dim Elements3 As List(Of IHit2Element) = (From n In hit2 Where n.MainType = "ZDX" AndAlso n.Data.CompoundShearBrackets > 0
                                                  Order By percXExpensiveMutiplier * n.Costs.PercentExpensive + n.BuildingPhysics.PercentDifference).ToList
        Dim Elements4 As List(Of IHit2Element) = (From n In hit2 Where n.MainType = "ZDX" AndAlso n.Data.CompoundShearBrackets = 0
                                                  Order By percXExpensiveMutiplier * n.Costs.PercentExpensive + n.BuildingPhysics.PercentDifference).ToList

        ' All five main types are ranked together in one list.
        Dim Elements5 As List(Of IHit2Element) = (From n In hit2 Where n.MainType = "MVX" Or n.MainType = "MVXL" Or n.MainType = "DD" Or n.MainType = "DDL" Or n.MainType = "DVL"
                                                  Order By percXExpensiveMutiplier * n.Costs.PercentExpensive + n.BuildingPhysics.PercentDifference).ToList

        Dim Elements6 As List(Of IHit2Element) = (From n In hit2 Where n.MainType = "FK").ToList
        Dim newSortList As New List(Of IHit2Element)
        ' For any other specialSortOrder value, no ZVX or ZDX element is added.
        Select Case specialSortOrder
            Case ESpecialSortOrder.ProductionDuration
                ' Union appends the ZDX list after the whole ZVX list, so scores are ranked within
                ' each main type, not across both.
                newSortList.AddRange(SortSKElementsToEnd(Elements1.Union(Elements3).ToList))
                newSortList.AddRange(SortSKElementsToEnd(Elements2.Union(Elements4).ToList))
            Case ESpecialSortOrder.OuterWallElements
                newSortList.AddRange(SortSKElementsToEnd(Elements2.Union(Elements4).ToList))
                newSortList.AddRange(SortSKElementsToEnd(Elements1.Union(Elements3).ToList))
        End Select

        ' The MVX-family block follows the ZVX/ZDX blocks, then the FK elements.
        newSortList.AddRange(SortSKElementsToEnd(Elements5))
        newSortList.AddRange(Elements6)

        Return newSortList
    End Function
    ''' <summary>
    ''' Sortiert Elemente Die SK im Namen haben
    ''' </summary>
    Private Function SortSKElementsToEnd(elements As List(Of IHit2Element)) As List(Of IHit2Element)
        ' Contains is case-sensitive, so a lowercase "sk" is not moved.
        If elements.Any(Function(n) (n.Type.Contains("SK"))) Then
            Dim sk As List(Of IHit2Element) = (From n In elements
                                               Where (n.Type.Contains("SK"))).ToList
            ' Non-SK elements keep their order, then the SK elements follow in theirs. Union drops
            ' duplicates.
            elements = elements.Where(Function(n) Not (n.Type.Contains("SK"))).ToList().Union(sk).ToList
        End If
        ' When no element has SK, the same list instance is returned.
        Return elements
    End Function

End Class
