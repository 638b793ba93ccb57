' Extends the Case5 DIN generator with a load train and the NL HIT2 load combinations. LoadGen
' lets the base class build its load cases first, then appends ten free line load cases named
' Lastzug, each carrying the train's line load q at a different place along the slab edges.
' CombiGen reads the factors from the PartialSafetyFactor_NLHIT2 component and adds combination
' rules to the shared FemBearingList instance. Those rules treat case 1 as constant, cases 2 to
' maxLF-10 as ordinary variable cases and the last ten as the train positions, so both methods
' read FEM.maxLF and LoadGen's ten cases must exist before CombiGen runs.
Imports SellaVia.FEM
Imports HIT.Project
<FemGeneration(1, "Case5", "NL HIT2")>
Public Class Case5GenNLHIT2
    Inherits Case5GenDIN
    Public Sub New(ByVal serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub
    ''' <summary>
    ''' Places the train on the slab as ten line load cases, numbered consecutively from one past
    ''' the highest existing case: two along Y near x = a, three along X, three along Y at the far X
    ''' edge and two along X at the far Y edge.
    ''' </summary>
    Public Overrides Sub LoadGen()
        ' The base cases are created first, so SetMaxLoadCaseNumber counts them and the new
        ' numbers follow them.
        MyBase.LoadGen()
        Dim loadTrain As LoadTrain = Pos.Loads.GetComponent(Of LoadTrain)()
        FEM.SetMaxLoadCaseNumber()
        Dim maxLF As Integer = FEM.maxLF + 1
        Dim PosGeo As Case2SlabGeometrie = Pos.Geometry.GetComponent(Of Case2SlabGeometrie)()
        Dim lBriefTafel As Double
        Dim lLongTafel As Double
        ' Y distance from node 1 to node nKy1.
        lBriefTafel = (FEM.Knoten(FEM.nKy1).Y - FEM.Knoten(1).Y)
        ' Clamps the loaded length to the slab width in Y. A 6 m width and an 8 m train give 6.
        Dim lBriefFahrbahn As Double = Math.Min(lBriefTafel, loadTrain.l(SellaVia.Measurement.Linear.m))
        ' Start lBriefTafel - lBriefFahrbahn plus length lBriefFahrbahn equals lBriefTafel, so
        ' this case reaches the far Y coordinate. The next case starts at 0 instead.
        Call FemModeling.SetFreeLineLoad(maxLF, "Y", loadTrain.a(SellaVia.Measurement.Linear.m), lBriefTafel - lBriefFahrbahn, lBriefFahrbahn, loadTrain.q(SellaVia.Measurement.Lineload.kN_m), False, "Lastzug", "LT")
        Call FemModeling.SetFreeLineLoad(maxLF + 1, "Y", loadTrain.a(SellaVia.Measurement.Linear.m), 0, lBriefFahrbahn, loadTrain.q(SellaVia.Measurement.Lineload.kN_m), False, "Lastzug", "LT")
        ' X distance from node 1 to node nK - nKy + 1. It is used as the slab length for all later
        ' X and edge positions.
        lLongTafel = FEM.Knoten((FEM.nK - FEM.nKy + 1)).X - FEM.Knoten(1).X
        'Fahrbahn bei x und y = 0+1 Zeitig belasten
        Call FemModeling.SetFreeLineLoad(maxLF + 2, "X", FEM.Knoten(1).X, loadTrain.a(SellaVia.Measurement.Linear.m), loadTrain.l(SellaVia.Measurement.Linear.m), loadTrain.q(SellaVia.Measurement.Lineload.kN_m), False, "Lastzug", "LT")
        ' The three X cases start at node 1's X, at the centre and at lLongTafel - l. For the
        ' centre, a 20 m length and a 6 m train give a start of 7 and an end at 13.
        Call FemModeling.SetFreeLineLoad(maxLF + 3, "X", (lLongTafel - loadTrain.l(SellaVia.Measurement.Linear.m)) / 2, loadTrain.a(SellaVia.Measurement.Linear.m), loadTrain.l(SellaVia.Measurement.Linear.m), loadTrain.q(SellaVia.Measurement.Lineload.kN_m), False, "Lastzug", "LT")
        Call FemModeling.SetFreeLineLoad(maxLF + 4, "X", lLongTafel - loadTrain.l(SellaVia.Measurement.Linear.m), loadTrain.a(SellaVia.Measurement.Linear.m), loadTrain.l(SellaVia.Measurement.Linear.m), loadTrain.q(SellaVia.Measurement.Lineload.kN_m), False, "Lastzug", "LT")

        ' lBriefTafel is reassigned to the Y distance between nodes nK - nKy + 1 and nK, and the
        ' next five cases use this new value.
        lBriefTafel = (FEM.Knoten(FEM.nK).Y - FEM.Knoten((FEM.nK - FEM.nKy + 1)).Y)
        ' These three Y cases sit at x = lLongTafel - a. Unlike the first pair, their length is
        ' the full l with no clamp to the width.
        Call FemModeling.SetFreeLineLoad(maxLF + 5, "Y", lLongTafel - loadTrain.a(SellaVia.Measurement.Linear.m), FEM.Knoten(FEM.nK - FEM.nKy + 1).Y, loadTrain.l(SellaVia.Measurement.Linear.m), loadTrain.q(SellaVia.Measurement.Lineload.kN_m), False, "Lastzug", "LT")
        ' Centred start, e.g. width 9 and l 5 give (9 - 5) / 2 = 2.
        Call FemModeling.SetFreeLineLoad(maxLF + 6, "Y", lLongTafel - loadTrain.a(SellaVia.Measurement.Linear.m), (lBriefTafel - loadTrain.l(SellaVia.Measurement.Linear.m)) / 2, loadTrain.l(SellaVia.Measurement.Linear.m), loadTrain.q(SellaVia.Measurement.Lineload.kN_m), False, "Lastzug", "LT")
        Call FemModeling.SetFreeLineLoad(maxLF + 7, "Y", lLongTafel - loadTrain.a(SellaVia.Measurement.Linear.m), lBriefTafel - loadTrain.l(SellaVia.Measurement.Linear.m), loadTrain.l(SellaVia.Measurement.Linear.m), loadTrain.q(SellaVia.Measurement.Lineload.kN_m), False, "Lastzug", "LT")

        ' The free length is lLongTafel minus the X offset of node (nKx1 - 1) * nKy1 + 1 from node
        ' 1, clamped to l. With length 20, offset 12 and l 5 the result is 5, so the next two
        ' cases start at 15 and 12.
        Dim lLongFahrbahn As Double = Math.Min(lLongTafel - (FEM.Knoten((FEM.nKx1 - 1) * FEM.nKy1 + 1).X - FEM.Knoten(1).X), loadTrain.l(SellaVia.Measurement.Linear.m))
        ' Both remaining X cases run at y = lBriefTafel - a, one ending at lLongTafel and one
        ' starting at the node offset.
        Call FemModeling.SetFreeLineLoad(maxLF + 8, "X", lLongTafel - lLongFahrbahn, lBriefTafel - loadTrain.a(SellaVia.Measurement.Linear.m), lLongFahrbahn, loadTrain.q(SellaVia.Measurement.Lineload.kN_m), False, "Lastzug", "LT")
        Call FemModeling.SetFreeLineLoad(maxLF + 9, "X", (FEM.Knoten((FEM.nKx1 - 1) * FEM.nKy1 + 1).X - FEM.Knoten(1).X), lBriefTafel - loadTrain.a(SellaVia.Measurement.Linear.m), lLongFahrbahn, loadTrain.q(SellaVia.Measurement.Lineload.kN_m), False, "Lastzug", "LT")
    End Sub

    ''' <summary>
    ''' Methode, um die Lastfallkombinationen aufzubauen
    ''' </summary>
    ''' <remarks>Pauschal wird überall das NL_LOAD verwendet, auch wenn diese abgewählt ist.
    '''  Sonst müsste alles individuell angepasst werden, was bei einem gen-Modul noch vertretbar wäre</remarks>
    Public Overrides Sub CombiGen()
        ' g, gg, p, Psi and mf are read once here and feed both the formula strings and the
        ' numeric term factors below.
        Dim NL_HIT2Load As PartialSafetyFactor_NLHIT2 = Pos.Loads.GetComponent(Of PartialSafetyFactor_NLHIT2)()

        Dim combinationRule As SellaVia.Calculation.LoadCombination
        ' Every rule below is appended to this shared instance's CombinationRules.
        Dim comb As SellaVia.FEM.FemBearingList = SellaVia.FEM.FemBearingList.GetInstance

        'Combi 0 Gruppe:
        Dim funcTemplate As String = String.Empty
        ' When maxLF is 12, ten train cases leave only L2 as an ordinary variable case, so the
        ' template has no bracketed list.
        If Me.FEM.maxLF = 12 Then
            funcTemplate = "{0}*L1?{1}*L2"
        Else
            funcTemplate = "{0}*L1+{1}*(L2"
            ' Lists L2 to L(maxLF-10). For maxLF 14 the template becomes "{0}*L1+{1}*(L2?L3?L4)".
            For i As Integer = 3 To FEM.maxLF - 10
                funcTemplate &= "?L" & i.ToString
            Next
            funcTemplate &= ")"
        End If

        'ULS
        Dim ulsCombination As FentaVan.Calculation.ILoadCombination = New FentaVan.Calculation.LoadCombination
        ' The text formula and the SubLoadCaseTerms tree describe the same rule. A factor changed
        ' in one must also be changed in the other.
        ulsCombination.SubLoadCaseTerms.Add(ulsCombination.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Constant, NL_HIT2Load.g))
        ' Adds cases 2 to maxLF-10 as ordinary load cases with factor p. This range matches the
        ' L2..L(maxLF-10) list in funcTemplate.
        For i As Integer = 2 To FEM.maxLF - 10
            ulsCombination.SubLoadCaseTerms.Add(ulsCombination.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.LoadCase, NL_HIT2Load.p))
        Next
        combinationRule = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format(funcTemplate, NL_HIT2Load.g.ToString(nf), NL_HIT2Load.p.ToString(nf)), ulsCombination)
        comb.CombinationRules.Add(combinationRule)

        'NL ULS
        ulsCombination = New FentaVan.Calculation.LoadCombination
        ' The NL rule uses gg on the constant case and the product p*Psi on each variable case.
        ' The text writes that product as two separate factors.
        ulsCombination.SubLoadCaseTerms.Add(ulsCombination.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Constant, NL_HIT2Load.gg))
        For i As Integer = 2 To FEM.maxLF - 10
            ulsCombination.SubLoadCaseTerms.Add(ulsCombination.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.LoadCase, NL_HIT2Load.p * NL_HIT2Load.Psi))
        Next
        combinationRule = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format(funcTemplate, NL_HIT2Load.gg.ToString(nf), String.Format("{0}*{1}", NL_HIT2Load.p.ToString(nf), NL_HIT2Load.Psi.ToString(nf))), ulsCombination)
        comb.CombinationRules.Add(combinationRule)


        'ULS minimal
        ulsCombination = New FentaVan.Calculation.LoadCombination
        ' The minimal variant keeps L1 at a fixed 0.9 and the variable cases at p.
        ulsCombination.SubLoadCaseTerms.Add(ulsCombination.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Constant, 0.9))
        For i As Integer = 2 To FEM.maxLF - 10
            ulsCombination.SubLoadCaseTerms.Add(ulsCombination.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.LoadCase, NL_HIT2Load.p))
        Next
        combinationRule = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format(funcTemplate, 0.9.ToString(nf), NL_HIT2Load.p.ToString(nf)), ulsCombination)
        comb.CombinationRules.Add(combinationRule)

        'Combi 1 Gruppe:
        Const combiTemplate As String = "{0}*L1+{1}*(L{2}"
        'ULS
        ulsCombination = New FentaVan.Calculation.LoadCombination
        ' The group 1 rules cover only the ten train cases, maxLF-9 to maxLF, which are the ten
        ' cases appended by LoadGen.
        ulsCombination.SubLoadCaseTerms.Add(ulsCombination.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Constant, NL_HIT2Load.g))
        For i As Integer = FEM.maxLF - 9 To FEM.maxLF
            ' The train cases use PointInTimeDependentLoadCase instead of LoadCase, unlike the
            ' variable cases in the rules above.
            ulsCombination.SubLoadCaseTerms.Add(ulsCombination.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.PointInTimeDependentLoadCase, NL_HIT2Load.p))
        Next
        Dim sFunc As String
        ' The first train case goes into the template and the other nine are appended with "|".
        ' For maxLF 14 with g 1.35 the result is "1.35*L1+p*(L5|L6|...|L14)", where the real
        ' formatted value replaces p.
        sFunc = String.Format(combiTemplate, NL_HIT2Load.g.ToString(nf), NL_HIT2Load.p.ToString(nf), FEM.maxLF - 9)
        For i As Integer = FEM.maxLF - 8 To FEM.maxLF
            sFunc &= String.Format("|L{0}", i)
        Next
        sFunc &= ")"
        combinationRule = New SellaVia.Calculation.LoadCombinationObjectTree(sFunc, ulsCombination)
        comb.CombinationRules.Add(combinationRule)

        'NL ULS
        ulsCombination = New FentaVan.Calculation.LoadCombination
        ulsCombination.SubLoadCaseTerms.Add(ulsCombination.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Constant, NL_HIT2Load.gg))
        For i As Integer = FEM.maxLF - 9 To FEM.maxLF
            ulsCombination.SubLoadCaseTerms.Add(ulsCombination.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.PointInTimeDependentLoadCase, NL_HIT2Load.p * NL_HIT2Load.Psi))
        Next
        sFunc = String.Format(combiTemplate, NL_HIT2Load.gg.ToString(nf), String.Format("{0}*{1}", NL_HIT2Load.p.ToString(nf), NL_HIT2Load.Psi.ToString(nf)), FEM.maxLF - 9)
        For i As Integer = FEM.maxLF - 8 To FEM.maxLF
            sFunc &= String.Format("|L{0}", i)
        Next
        sFunc &= ")"
        combinationRule = New SellaVia.Calculation.LoadCombinationObjectTree(sFunc, ulsCombination)
        comb.CombinationRules.Add(combinationRule)

        'ULS minimal
        ulsCombination = New FentaVan.Calculation.LoadCombination
        ulsCombination.SubLoadCaseTerms.Add(ulsCombination.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Constant, 0.9))
        For i As Integer = FEM.maxLF - 9 To FEM.maxLF
            ulsCombination.SubLoadCaseTerms.Add(ulsCombination.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.PointInTimeDependentLoadCase, NL_HIT2Load.p))
        Next
        sFunc = String.Format(combiTemplate, 0.9.ToString(nf), NL_HIT2Load.p.ToString(nf), FEM.maxLF - 9)
        For i As Integer = FEM.maxLF - 8 To FEM.maxLF
            sFunc &= String.Format("|L{0}", i)
        Next
        sFunc &= ")"
        combinationRule = New SellaVia.Calculation.LoadCombinationObjectTree(sFunc, ulsCombination)
        comb.CombinationRules.Add(combinationRule)


        'G komplett
        ulsCombination = New FentaVan.Calculation.LoadCombination
        ' G komplett keeps L1 at 1 and scales the variable cases by mf. In the text the factor is
        ' written as "1*mf".
        ulsCombination.SubLoadCaseTerms.Add(ulsCombination.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Constant, 1))
        For i As Integer = 2 To FEM.maxLF - 10
            ulsCombination.SubLoadCaseTerms.Add(ulsCombination.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.LoadCase, NL_HIT2Load.mf))
        Next
        combinationRule = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format(funcTemplate, 1.0.ToString(nf), String.Format("{0}*{1}", 1.0.ToString(nf), NL_HIT2Load.mf.ToString(nf))), ulsCombination)
        comb.CombinationRules.Add(combinationRule)

        'ULS
        ulsCombination = New FentaVan.Calculation.LoadCombination
        ' From here on the rules repeat the ULS and NL ULS patterns above with the partial factors
        ' set to 1. Psi is kept in the NL variants.
        ulsCombination.SubLoadCaseTerms.Add(ulsCombination.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Constant, 1))
        For i As Integer = 2 To FEM.maxLF - 10
            ulsCombination.SubLoadCaseTerms.Add(ulsCombination.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.LoadCase, 1))
        Next
        combinationRule = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format(funcTemplate, 1.0.ToString(nf), 1.0.ToString(nf)), ulsCombination)
        comb.CombinationRules.Add(combinationRule)

        'NL ULS
        ulsCombination = New FentaVan.Calculation.LoadCombination
        ulsCombination.SubLoadCaseTerms.Add(ulsCombination.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Constant, 1))
        For i As Integer = 2 To FEM.maxLF - 10
            ulsCombination.SubLoadCaseTerms.Add(ulsCombination.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.LoadCase, 1 * NL_HIT2Load.Psi))
        Next
        combinationRule = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format(funcTemplate, 1.0.ToString(nf), String.Format("{0}*{1}", 1.0.ToString(nf), NL_HIT2Load.Psi.ToString(nf))), ulsCombination)
        comb.CombinationRules.Add(combinationRule)

        'Combi 1 Gruppe:
        'ULS
        ulsCombination = New FentaVan.Calculation.LoadCombination
        ' Unfactored counterpart of the group 1 rules, built over the same ten train cases.
        ulsCombination.SubLoadCaseTerms.Add(ulsCombination.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Constant, 1))
        For i As Integer = FEM.maxLF - 9 To FEM.maxLF
            ulsCombination.SubLoadCaseTerms.Add(ulsCombination.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.PointInTimeDependentLoadCase, 1))
        Next
        sFunc = String.Format(combiTemplate, 1.0.ToString(nf), 1.0.ToString(nf), FEM.maxLF - 9)
        For i As Integer = FEM.maxLF - 8 To FEM.maxLF
            sFunc &= String.Format("|L{0}", i)
        Next
        sFunc &= ")"
        combinationRule = New SellaVia.Calculation.LoadCombinationObjectTree(sFunc, ulsCombination)
        comb.CombinationRules.Add(combinationRule)

        'NL ULS
        ulsCombination = New FentaVan.Calculation.LoadCombination
        ulsCombination.SubLoadCaseTerms.Add(ulsCombination.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Constant, 1))
        For i As Integer = FEM.maxLF - 9 To FEM.maxLF
            ulsCombination.SubLoadCaseTerms.Add(ulsCombination.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.PointInTimeDependentLoadCase, 1 * NL_HIT2Load.Psi))
        Next
        sFunc = String.Format(combiTemplate, 1.0.ToString(nf), String.Format("{0}*{1}", 1.0.ToString(nf), NL_HIT2Load.Psi.ToString(nf)), FEM.maxLF - 9)
        For i As Integer = FEM.maxLF - 8 To FEM.maxLF
            sFunc &= String.Format("|L{0}", i)
        Next
        sFunc &= ")"
        combinationRule = New SellaVia.Calculation.LoadCombinationObjectTree(sFunc, ulsCombination)
        comb.CombinationRules.Add(combinationRule)

        'Kombinationsgruppen aufbauen (ULS und SLS):
        Dim ListGr0 As List(Of Integer) = New List(Of Integer)
        Dim ListGr1 As List(Of Integer) = New List(Of Integer)

        ' The group indices follow the order in which rules were added above. Indices 0 to 6 are
        ' the six factored rules plus G komplett, and 7 to 10 are the four rules with factor 1.
        ' Inserting or reordering an Add call shifts these ranges.
        For i As Integer = 0 To 6
            ListGr0.Add(i)
        Next
        For i As Integer = 7 To 10
            ListGr1.Add(i)
        Next
        ' The groups are added after all rules, in the same order as the index lists.
        comb.CombinationGroups.Add(ListGr0)
        comb.CombinationGroups.Add(ListGr1)
    End Sub
End Class
