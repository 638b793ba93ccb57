Imports System.Globalization
Imports System.Threading
Imports FentaVan.Calculation
Imports SellaVia.FEM

Namespace FEM

    ''' <summary>The FEM engine keeps its model in singletons, so these tests run one after another.</summary>
    <CollectionDefinition("FEM", DisableParallelization:=True)>
    Public Class FemCollection
    End Class

    <Collection("FEM")>
    Public Class FemTests
        Implements IDisposable

        Private ReadOnly _culture As CultureInfo = Thread.CurrentThread.CurrentCulture

        Public Sub New()
            Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Thread.CurrentThread.CurrentCulture = _culture
        End Sub

        ''' <summary>The 4 m x 2 m slab, unloaded, on spring bearings along its two short edges.</summary>
        Private Shared Function SlabOnItsShortEdges() As FemBearingList
            Dim fem As FiniteElemente = FiniteElemente.GetInstance()
            Dim modeling As FemModeling = FemModeling.GetInstance()
            modeling.Clear()
            modeling.SetNewRectangleSlab(4.0, 2.0)
            fem.SetNewMaterial(20)
            Dim bearings As FemBearingList = FemBearingList.GetInstance()
            Dim left As New FemBearing With {.TYP = FemBearing.eTypeLager.VEinSpYRi}
            Dim right As New FemBearing With {.TYP = FemBearing.eTypeLager.VEinSpYRi}
            For k As Integer = 1 To fem.nKy
                left.Add(k)
                right.Add(fem.nK - fem.nKy + k)
            Next
            bearings.Bearing.Add(left)
            bearings.Bearing.Add(right)
            Return bearings
        End Function

        ''' <summary>
        ''' A 4 m x 2 m slab on spring bearings along its two short edges. Load case 1 is 10 kN/m²
        ''' down on the whole slab, load case 2 is 5 kN/m² up on the left half. Rule 1 combines
        ''' them as "1.35*L1?1.5*L2" with L1 permanent and L2 variable; a given formula is rule 2.
        ''' </summary>
        Friend Shared Sub SolveSlab(Optional rule2 As String = Nothing)
            Dim modeling As FemModeling = FemModeling.GetInstance()
            Dim bearings As FemBearingList = SlabOnItsShortEdges()
            modeling.SetAreaLoad(1, 10.0, "Eigengewicht", "g")
            modeling.SetPartAreaLoad(2, -5.0, 0.0, 0.0, 2.0, 2.0, "Sog", "s")
            Dim combination As ILoadCombination = New FentaVan.Calculation.LoadCombination()
            combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.35))
            combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, 1.5))
            bearings.CombinationRules.Add(New SellaVia.Calculation.LoadCombinationObjectTree("1.35*L1?1.5*L2", combination))
            If rule2 IsNot Nothing Then bearings.CombinationRules.Add(New SellaVia.Calculation.LoadCombination() With {.Formular = rule2})
            modeling.Calculation()
        End Sub

        <Fact>
        Public Sub Slab_ReactionsBalanceTheLoadAndAreSymmetric()
            SolveSlab()
            Dim fem As FiniteElemente = FiniteElemente.GetInstance()
            Dim case1 As FiniteElemente.LoadSum = fem.ConditionOfEquilibrium(0)
            Assert.Equal(80.0, case1.Action, 6)
            Assert.Equal(80.0, case1.Reaction, 6)
            Dim bearings As FemBearingList = FemBearingList.GetInstance()
            Dim sumLeft As Double = 0, sumRight As Double = 0
            For k As Integer = 1 To fem.nKy
                sumLeft += bearings.Bearing(0).Vz(1, k)
                sumRight += bearings.Bearing(1).Vz(1, k)
            Next
            Assert.Equal(sumLeft, sumRight, 6)
            Assert.Equal(80.0, sumLeft + sumRight, 6)
        End Sub

        <Fact>
        Public Sub Slab_CombinationTakesTheVariableCaseOnlyWhereUnfavourable()
            SolveSlab()
            Dim fem As FiniteElemente = FiniteElemente.GetInstance()
            Dim combined As FemNoteValues = fem.CombiFz.Combinations(0)
            Dim raised As Integer = 0
            For n As Integer = 1 To fem.nK
                Dim permanent As Double = 1.35 * fem.fz(1, n)
                Dim variable As Double = 1.5 * fem.fz(2, n)
                Assert.Equal(permanent + System.Math.Max(0, variable), combined.Note(n - 1).Max, 9)
                Assert.Equal(permanent + System.Math.Min(0, variable), combined.Note(n - 1).Min, 9)
                If variable <> 0 Then raised += 1
            Next
            Assert.True(raised > 0)
        End Sub

        ''' <summary>Rule 2 ("1*L1") lies inside rule 1's range: the extreme trapezoid ordinates stay those of rule 1.</summary>
        <Fact>
        Public Sub ExtremeTrapezoidsAreTheEnvelopeOfAllCombinations()
            SolveSlab("1*L1")
            Dim left As FemBearing = FemBearingList.GetInstance().Bearing(0)
            Dim rule1Min = left.ExTVz(0, 0), rule1Max = left.ExTVz(1, 0)
            Assert.Equal(System.Math.Min(rule1Min.q1, rule1Min.q2), left.ExT_q_Vz.Min, 9)
            Assert.Equal(System.Math.Max(rule1Max.q1, rule1Max.q2), left.ExT_q_Vz.Max, 9)
        End Sub

        ''' <summary>
        ''' A 5 kN/m line load along the top edge (y = 2 m) of SlabOnItsShortEdges: it must reach the top
        ''' nodes, so the middle of the top edge sags more than the middle of the bottom edge.
        ''' </summary>
        <Fact>
        Public Sub LineLoadOnTheTopEdgeLoadsTheTopNodes()
            SlabOnItsShortEdges()
            Dim modeling As FemModeling = FemModeling.GetInstance()
            Dim fem As FiniteElemente = FiniteElemente.GetInstance()
            modeling.SetLineLoad(1, 5.0, 0, 0, FemModeling.eLineLoadSide.Top, False, "Geländer", "gGel")
            modeling.Calculation()
            Assert.Equal(20.0, fem.ConditionOfEquilibrium(0).Action, 6)
            Assert.Equal(20.0, fem.ConditionOfEquilibrium(0).Reaction, 6)
            Dim topMiddle As Integer = (fem.nKx \ 2 + 1) * fem.nKy
            Assert.True(System.Math.Abs(fem.fz(1, topMiddle)) > System.Math.Abs(fem.fz(1, topMiddle - fem.nKy + 1)))
        End Sub

        ''' <summary>
        ''' One rule as a formula (evaluated by the formula parser) and the same rule as load case
        ''' terms must give the same envelope: L1 always, L2 where unfavourable, the worse of L3
        ''' and L4 or neither.
        ''' </summary>
        <Fact>
        Public Sub CombinationValues_FormulaAndTermsGiveTheSameEnvelope()
            Dim bearings As FemBearingList = FemBearingList.GetInstance()
            bearings.Clear()
            Dim formula As New SellaVia.Calculation.LoadCombination()
            formula.Formular = "2*L1?1.5*L2+0.5*(L3|L4)"
            bearings.CombinationRules.Add(formula)
            Dim terms As ILoadCombination = New FentaVan.Calculation.LoadCombination()
            terms.SubLoadCaseTerms.Add(terms.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 2))
            terms.SubLoadCaseTerms.Add(terms.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, 1.5))
            terms.SubLoadCaseTerms.Add(terms.CreateNewLoadCaseTerm(3, ELoadCaseType.Traffic, 0.5))
            terms.SubLoadCaseTerms.Add(terms.CreateNewLoadCaseTerm(4, ELoadCaseType.Traffic, 0.5))
            bearings.CombinationRules.Add(New SellaVia.Calculation.LoadCombinationObjectTree(formula.Formular, terms))

            ' Values(case, node): node 1 has L2 < 0, L3 > 0, L4 < 0; node 2 has L2 > 0, L3 and L4 < 0.
            Dim values(4, 2) As Double
            values(1, 1) = 1 : values(2, 1) = -2 : values(3, 1) = 4 : values(4, 1) = -6
            values(1, 2) = -1 : values(2, 2) = 2 : values(3, 2) = -2 : values(4, 2) = -4
            Dim result As New FemCombinationValues(values)

            Assert.Equal(New String() {"2*L1", "2*L1+0.5*L3", "2*L1+0.5*L4", "2*L1+1.5*L2", "2*L1+1.5*L2+0.5*L3", "2*L1+1.5*L2+0.5*L4"},
                         formula.CombinationsList.OrderBy(Function(s) s, StringComparer.Ordinal).ToArray())
            For Each rule As FemNoteValues In result.Combinations
                Assert.Equal(2 + 2, rule.Note(0).Max, 9)
                Assert.Equal(2 - 3 - 3, rule.Note(0).Min, 9)
                Assert.Equal(-2 + 3, rule.Note(1).Max, 9)
                Assert.Equal(-2 - 2, rule.Note(1).Min, 9)
            Next
            Assert.Equal(2, result.Combinations.Count)
        End Sub

    End Class

End Namespace
