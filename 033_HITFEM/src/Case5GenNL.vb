' Builds the load-train load cases and the load combination rules of the FEM model for the NL
' variant of Case5, on top of what Case5GenDIN already produces. LoadGen lets the base class
' generate its loads first. It then appends six line-load cases numbered after the current highest
' one: three along X and three along Y. CombiGen builds eight combination rules from the NL
' partial safety factors and sorts them into two groups. It treats the last six load cases (maxLF
' - 5 to maxLF) as the train loads, so it expects LoadGen to have run and maxLF to count them.
Imports SellaVia.Physics.Mechanics
Imports SellaVia.Physics.SectionGeometry
Imports SellaVia.Measurement
Imports SellaVia
Imports SellaVia.ComponentModel
Imports SellaVia.FEM
Imports SellaVia.Calculation
Imports HIT.Project
Imports FentaVan.Calculation


<FemGenerationAttribute(1, "Case5", "NL")>
Public Class Case5GenNL
    Inherits Case5GenDIN
    Public Sub New(serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    ''' <summary>
    ''' Every train load uses the intensity q, length l and offset a of the project's LoadTrain
    ''' component, and is labelled "Lastzug"/"LT".
    ''' </summary>
    Public Overrides Sub LoadGen()
        ''Case5生成Load
        MyBase.LoadGen()

        Dim LC1_LZ As HIT.Project.LoadTrain = Pos.Loads.GetComponent(Of LoadTrain)()

        ' The base loads are generated first and maxLF is refreshed before i1 is derived, so the
        ' six new cases i1 to i1 + 5 follow every existing case.
        FEM.SetMaxLoadCaseNumber()
        Dim i1 As Integer = FEM.maxLF + 1

        Dim slabgeo As Case2SlabGeometrie = Pos.Geometry.GetComponent(Of Case2SlabGeometrie)()
        ' Span in X, measured from node 1 to node nK - nKy + 1.
        Dim L1rand As Double = FEM.Knoten(FEM.nK - FEM.nKy + 1).X - FEM.Knoten(1).X

        ' The three X loads share the second position argument a and the length l, and differ only
        ' in start: node 1's X, centred at (L1rand - l)/2, and flush with the far end at L1rand -
        ' l. Example: L1rand = 12 m and l = 4 m give starts of 4 m and 8 m for the last two.
        FemModeling.SetFreeLineLoad(i1, "X", FEM.Knoten(1).X, LC1_LZ.a(Linear.m), LC1_LZ.l(Linear.m), LC1_LZ.q(Lineload.kN_m), False, "Lastzug", "LT")
        FemModeling.SetFreeLineLoad(i1 + 1, "X", (L1rand - LC1_LZ.l(Linear.m)) / 2, LC1_LZ.a(Linear.m), LC1_LZ.l(Linear.m), LC1_LZ.q(Lineload.kN_m), False, "Lastzug", "LT")
        FemModeling.SetFreeLineLoad(i1 + 2, "X", L1rand - LC1_LZ.l(Linear.m), LC1_LZ.a(Linear.m), LC1_LZ.l(Linear.m), LC1_LZ.q(Lineload.kN_m), False, "Lastzug", "LT")

        ' Span in Y, measured from node nK - nKy + 1 to node nK.
        Dim L2rand As Double = FEM.Knoten(FEM.nK).Y - FEM.Knoten(FEM.nK - FEM.nKy + 1).Y
        ' For the Y loads the position arguments swap roles. The first is fixed at L1rand - a and
        ' the second steps through that node's Y, (L2rand - l)/2 and L2rand - l, mirroring the X
        ' pattern.
        FemModeling.SetFreeLineLoad(i1 + 3, "Y", L1rand - LC1_LZ.a(Linear.m), FEM.Knoten(FEM.nK - FEM.nKy + 1).Y, LC1_LZ.l(Linear.m), LC1_LZ.q(Lineload.kN_m), False, "Lastzug", "LT")
        FemModeling.SetFreeLineLoad(i1 + 4, "Y", L1rand - LC1_LZ.a(Linear.m), (L2rand - LC1_LZ.l(Linear.m)) / 2, LC1_LZ.l(Linear.m), LC1_LZ.q(Lineload.kN_m), False, "Lastzug", "LT")
        FemModeling.SetFreeLineLoad(i1 + 5, "Y", L1rand - LC1_LZ.a(Linear.m), L2rand - LC1_LZ.l(Linear.m), LC1_LZ.l(Linear.m), LC1_LZ.q(Lineload.kN_m), False, "Lastzug", "LT")

    End Sub

    ''' <summary>
    ''' Only inserts and appends to the lists from FemBearingList.GetInstance and never clears them,
    ''' so a second call adds all eight rules and both groups again.
    ''' </summary>
    Public Overrides Sub CombiGen()
        ''Case5的LoadCombi
        Dim pf As PartialSafetyFactor_NL = Pos.Loads.GetComponent(Of PartialSafetyFactor_NL)()
        ''组合规则定义
        Dim LoadRule As SellaVia.Calculation.LoadCombination
        Dim GroupCombiRules As SellaVia.FEM.FemBearingList = FemBearingList.GetInstance()
        ' First of the six train load cases. For example, maxLF = 14 gives train cases 9 to 14 and
        ' variable cases 2 to 8.
        Dim nL1 As Integer = FEM.maxLF - 5

        '#Region "g. + p(N)"
        Dim sub_rule = String.Empty
        ' With maxLF = 8, case 2 is the only variable case, so no parenthesised list is built.
        ' Otherwise the loop adds "?L3" onwards, e.g. maxLF = 10 yields "{0}*L1+{1}*(L2?L3?L4)".
        ' Below 8 the loop does not run, leaving "(L2)".
        If FEM.maxLF = 8 Then
            sub_rule = "{0}*L1?{1}*L2"
        Else
            sub_rule = "{0}*L1+{1}*(L2"
            For i = 3 To FEM.maxLF - 6
                sub_rule += "?L" & i.ToString
            Next
            sub_rule += ")"
        End If

        ' The terms list case 1 as permanent with factor g and each case from 2 to maxLF - 6 as
        ' variable with factor p. The rule string repeats the same factors formatted with nf, so
        ' the terms and the string must be changed together.
        Dim combxm As ILoadCombination = New FentaVan.Calculation.LoadCombination()
        combxm.SubLoadCaseTerms.Add(combxm.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, pf.g))
        For i = 2 To FEM.maxLF - 6
            combxm.SubLoadCaseTerms.Add(combxm.CreateNewLoadCaseTerm(i, ELoadCaseType.Variable, pf.p))
        Next
        LoadRule = New LoadCombinationObjectTree(String.Format(sub_rule, pf.g.ToString(nf), pf.p.ToString(nf)), combxm)
        ' The rules are placed by a mix of fixed Insert indices and Add calls. Starting from an
        ' empty list, the final order is: this rule, the q.n rule, the gg rule, the two TB rules
        ' with p, then the three unfactored rules. Each index is at most the list count at the
        ' time of its call, so reordering these steps can put a rule in the wrong place or make
        ' Insert throw.
        GroupCombiRules.CombinationRules.Insert(0, LoadRule)
        '#End Region

        '#Region "g. + q.n(N)"
        combxm = New FentaVan.Calculation.LoadCombination()
        combxm.SubLoadCaseTerms.Add(combxm.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1))
        For i = 2 To FEM.maxLF - 6
            combxm.SubLoadCaseTerms.Add(combxm.CreateNewLoadCaseTerm(i, ELoadCaseType.Variable, pf.p))
        Next
        LoadRule = New LoadCombinationObjectTree(String.Format(sub_rule, 1.0.ToString(nf), pf.p.ToString(nf)), combxm)
        GroupCombiRules.CombinationRules.Insert(1, LoadRule)
        '#End Region

        '#Region "g. + q.n"
        combxm = New FentaVan.Calculation.LoadCombination()
        combxm.SubLoadCaseTerms.Add(combxm.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1))
        For i = 2 To FEM.maxLF - 6
            combxm.SubLoadCaseTerms.Add(combxm.CreateNewLoadCaseTerm(i, ELoadCaseType.Variable, 1))
        Next
        LoadRule = New LoadCombinationObjectTree(String.Format(sub_rule, 1.0.ToString(nf), 1.0.ToString(nf)), combxm)
        GroupCombiRules.CombinationRules.Add(LoadRule)
        '#End Region

        '#Region "g.g + g.q.n"
        combxm = New FentaVan.Calculation.LoadCombination()
        ' Permanent-only rule: just load case 1, scaled by gg.
        combxm.SubLoadCaseTerms.Add(combxm.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, pf.gg))

        sub_rule = "{0}*L1"

        LoadRule = New LoadCombinationObjectTree(String.Format(sub_rule, pf.gg.ToString(nf)), combxm)
        GroupCombiRules.CombinationRules.Insert(2, LoadRule)
        '#End Region

        '#Region "g.g + q.n"
        combxm = New FentaVan.Calculation.LoadCombination()
        combxm.SubLoadCaseTerms.Add(combxm.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1))
        sub_rule = "{0}*L1"
        LoadRule = New LoadCombinationObjectTree(String.Format(sub_rule, 1.0.ToString(nf)), combxm)
        GroupCombiRules.CombinationRules.Add(LoadRule)
        '#End Region

        '#Region "g. + g.p(TB) "
        combxm = New FentaVan.Calculation.LoadCombination()
        combxm.SubLoadCaseTerms.Add(combxm.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, pf.g))

        ' The six train cases are entered as Temperature-type terms, each with factor p, matching
        ' the alternatives L{2} to L{7} in the rule string.
        combxm.SubLoadCaseTerms.Add(combxm.CreateNewLoadCaseTerm(nL1, ELoadCaseType.Temperature, pf.p))
        combxm.SubLoadCaseTerms.Add(combxm.CreateNewLoadCaseTerm(nL1 + 1, ELoadCaseType.Temperature, pf.p))
        combxm.SubLoadCaseTerms.Add(combxm.CreateNewLoadCaseTerm(nL1 + 2, ELoadCaseType.Temperature, pf.p))
        combxm.SubLoadCaseTerms.Add(combxm.CreateNewLoadCaseTerm(nL1 + 3, ELoadCaseType.Temperature, pf.p))
        combxm.SubLoadCaseTerms.Add(combxm.CreateNewLoadCaseTerm(nL1 + 4, ELoadCaseType.Temperature, pf.p))
        combxm.SubLoadCaseTerms.Add(combxm.CreateNewLoadCaseTerm(nL1 + 5, ELoadCaseType.Temperature, pf.p))
        sub_rule = "{0}*L1+{1}*(L{2}|L{3}|L{4}|L{5}|L{6}|L{7})"
        LoadRule = New LoadCombinationObjectTree(String.Format(sub_rule, pf.g.ToString(nf), pf.p.ToString(nf), nL1.ToString,
                                                               (nL1 + 1).ToString,
                                                               (nL1 + 2).ToString,
                                                               (nL1 + 3).ToString,
                                                               (nL1 + 4).ToString,
                                                               (nL1 + 5).ToString), combxm)
        GroupCombiRules.CombinationRules.Insert(3, LoadRule)
        '#End Region

        '#Region "g. + g.p(TB) "
        combxm = New FentaVan.Calculation.LoadCombination()
        ' Same as the rule above except that case 1 keeps factor 1.
        combxm.SubLoadCaseTerms.Add(combxm.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1))
        combxm.SubLoadCaseTerms.Add(combxm.CreateNewLoadCaseTerm(nL1, ELoadCaseType.Temperature, pf.p))
        combxm.SubLoadCaseTerms.Add(combxm.CreateNewLoadCaseTerm(nL1 + 1, ELoadCaseType.Temperature, pf.p))
        combxm.SubLoadCaseTerms.Add(combxm.CreateNewLoadCaseTerm(nL1 + 2, ELoadCaseType.Temperature, pf.p))
        combxm.SubLoadCaseTerms.Add(combxm.CreateNewLoadCaseTerm(nL1 + 3, ELoadCaseType.Temperature, pf.p))
        combxm.SubLoadCaseTerms.Add(combxm.CreateNewLoadCaseTerm(nL1 + 4, ELoadCaseType.Temperature, pf.p))
        combxm.SubLoadCaseTerms.Add(combxm.CreateNewLoadCaseTerm(nL1 + 5, ELoadCaseType.Temperature, pf.p))
        sub_rule = "{0}*L1+{1}*(L{2}|L{3}|L{4}|L{5}|L{6}|L{7})"
        LoadRule = New LoadCombinationObjectTree(String.Format(sub_rule, 1.0.ToString(nf), pf.p.ToString(nf), nL1.ToString,
                                                               (nL1 + 1).ToString,
                                                               (nL1 + 2).ToString,
                                                               (nL1 + 3).ToString,
                                                               (nL1 + 4).ToString,
                                                               (nL1 + 5).ToString), combxm)
        GroupCombiRules.CombinationRules.Insert(4, LoadRule)
        '#End Region

        '#Region "g.g + PC/PT/Temp(TB) "
        combxm = New FentaVan.Calculation.LoadCombination()
        ' Fully unfactored: every term has factor 1 and is appended after the factored rules.
        combxm.SubLoadCaseTerms.Add(combxm.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1))
        combxm.SubLoadCaseTerms.Add(combxm.CreateNewLoadCaseTerm(nL1, ELoadCaseType.Temperature, 1))
        combxm.SubLoadCaseTerms.Add(combxm.CreateNewLoadCaseTerm(nL1 + 1, ELoadCaseType.Temperature, 1))
        combxm.SubLoadCaseTerms.Add(combxm.CreateNewLoadCaseTerm(nL1 + 2, ELoadCaseType.Temperature, 1))
        combxm.SubLoadCaseTerms.Add(combxm.CreateNewLoadCaseTerm(nL1 + 3, ELoadCaseType.Temperature, 1))
        combxm.SubLoadCaseTerms.Add(combxm.CreateNewLoadCaseTerm(nL1 + 4, ELoadCaseType.Temperature, 1))
        combxm.SubLoadCaseTerms.Add(combxm.CreateNewLoadCaseTerm(nL1 + 5, ELoadCaseType.Temperature, 1))
        sub_rule = "{0}*L1+{1}*(L{2}|L{3}|L{4}|L{5}|L{6}|L{7})"
        LoadRule = New LoadCombinationObjectTree(String.Format(sub_rule, 1.0.ToString(nf), 1.0.ToString(nf), nL1.ToString,
                                                               (nL1 + 1).ToString,
                                                               (nL1 + 2).ToString,
                                                               (nL1 + 3).ToString,
                                                               (nL1 + 4).ToString,
                                                               (nL1 + 5).ToString), combxm)

        GroupCombiRules.CombinationRules.Add(LoadRule)
        '#End Region

        Dim group1 As New List(Of Integer)
        ' When the list started empty, indices 0 to 4 are the five rules that carry a partial
        ' factor and 5 to 7 are the three all-1 rules. Group1 collects the first five and group2
        ' the last three.
        Dim group2 As New List(Of Integer)
        For i = 0 To 4
            group1.Add(i)
            If i < 3 Then
                group2.Add(5 + i)
            End If
        Next
        ' The groups hold rule positions, not references, so they stay valid only while the list
        ' order above is kept.
        GroupCombiRules.CombinationGroups.Add(group1)
        GroupCombiRules.CombinationGroups.Add(group2)
    End Sub

End Class
