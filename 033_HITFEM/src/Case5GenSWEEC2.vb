' Generates load cases and load-combination rules for the Case5 finite-element model under the SWE
' EC2 settings, reusing the inherited generator for everything it does not override. LoadGen runs
' the inherited load generation and then appends one more area load case holding the scaled snow
' value. CombiGen hands off to one of two rule builders depending on whether the load is a polygon
' load. Each builder reads the safety factors and snow load from the position's load components
' and picks a branch from partial-area loading, a nonzero moment and FEM.maxLF. A matching branch
' adds three combinations to the shared bearing list, so the case count left by load generation
' decides which branch, if any, produces rules.
Imports FentaVan.Calculation
Imports FentaVan.Extensions
Imports SellaVia.Calculation
Imports SellaVia.FEM
Imports SellaVia.Math
Imports SellaVia.Measurement
Imports SellaVia_Math = SellaVia.Math
Imports HIT.Contract
Imports HIT.Contract.ProjectObject
Imports HIT.Project
Imports HIT.Contract.FiniteElementModul.FiniteElementModul
Imports HIT.Contract.FiniteElementModul.FiniteElementModulExtend
''' <summary>
''' Subclass of the inherited Case5 generator that keeps its constructor and load generation, adds a
''' snow area load case, and replaces combination building with fixed three-rule sets built from
''' partial safety factors.
''' </summary>
<FemGeneration(1, "Case5", "SWE EC2 HIT2")>
Public Class Case5GenSWEEC2
    Inherits Case5GenDIN

    ''' <summary>
    ''' Only forwards the service provider to the base generator; no state of its own is set up
    ''' here.
    ''' </summary>
    Public Sub New(serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    ''' <summary>
    ''' Adds the snow load as a new area load case numbered one past the highest existing case.
    ''' Because the snow case always comes last, the combination builders treat the highest-numbered
    ''' case as the snow case.
    ''' </summary>
    Public Overrides Sub LoadGen()
        ' The base generator runs first so that all of its load cases exist before the highest
        ' case number is read below; calling it afterwards would let its cases take numbers that
        ' collide with the snow case.
        MyBase.LoadGen()
        Dim Snow As SnowLoad = Pos.Loads.GetComponent(Of SnowLoad)()
        Dim Lastfall As Integer
        ' Refreshes FEM.maxLF from the cases now in the model. Without this, maxLF could still
        ' hold a count from before the base generator ran, and the snow case could reuse an
        ' occupied number.
        Me.FEM.SetMaxLoadCaseNumber()
        ' Example: if the base generator left cases 1 to 4, maxLF is 4 and the snow case becomes
        ' load case 5.
        Lastfall = FEM.maxLF + 1
        Dim pSF As PartialSafetyFactor_SWE
        pSF = Pos.Loads.GetComponent(Of PartialSafetyFactor_SWE)()
        ' The area load value is MueSnow times the characteristic snow value read in kN/m². For
        ' example, MueSnow = 0.8 and s0 = 2.0 kN/m² give 1.6 kN/m². The case is tagged with load
        ' type "p", the same type used for the other variable cases.
        SetLAreaLoad(Lastfall, pSF.MueSnow * Snow.s0(Distributedload.kN_m2), "Schneelast", "p")
    End Sub

    ''' <summary>
    ''' Chooses the rule builder. The two builders differ only in which maxLF values they accept for
    ''' each loading situation; the factors they use are the same.
    ''' </summary>
    Public Overrides Sub CombiGen()
        If (Not Me.isPolygonLoad) Then
            CombiGenNotIsPolygonLoad()
        Else
            CombiGenIsPolygonLoad()
        End If
    End Sub
    ''' <summary>
    ''' Builds combination rules for non-polygon loads. There are four situations, formed by
    ''' partial-area loading (yes or no) and a significant moment (yes or no), and each accepts two
    ''' load case counts. A matched count adds three rules and returns. Any other count falls
    ''' through all checks and adds nothing. In every rule, case 1 is the permanent (Gc) case, the
    ''' cases in the middle are variable (peq), and the highest case is treated as snow.
    ''' </summary>
    Private Sub CombiGenNotIsPolygonLoad()
        Dim pSF As PartialSafetyFactor_SWE
        pSF = Pos.Loads.GetComponent(Of PartialSafetyFactor_SWE)()
        Dim Snow As SnowLoad = Pos.Loads.GetComponent(Of SnowLoad)()
        Dim C1 As SellaVia.Calculation.LoadCombination
        ' GetInstance hands out the shared bearing list, so the rules added here accumulate in it
        ' alongside any rules already present.
        Dim BL As SellaVia.FEM.FemBearingList = SellaVia.FEM.FemBearingList.GetInstance()
        Dim cla As ILoadCombination
        ' The sectioning component decides between the partial-area branches and the full-area
        ' branches. The partial-area counts are two higher than the full-area ones: 5–7 against
        ' 3–5.
        Dim secFVL As Case5AreaLoadingSectioning = Pos.Loads.GetComponent(Of Case5AreaLoadingSectioning)()
        ' With partial-area loading, this builder expects two more load cases than with full
        ' loading, so the accepted maxLF values move up by two.
        If secFVL.IsPartialAreaLoading Then
            ' A moment whose magnitude in kNm/m exceeds NullTolerance shifts the accepted counts
            ' up by one: 6 or 7 instead of 5 or 6. Values within the tolerance, including exactly
            ' zero, take the no-moment branch.
            If Math.Abs(Loads.mR(LineMoment.kNm_m)) > Me.NullTolerance Then

                ' Six cases: case 1 permanent, cases 2 to 5 variable, case 6 snow.
                If FEM.maxLF = 6 Then
                    ' First rule: full permanent factor, variable cases reduced by 0.7, snow
                    ' reduced by Psi. Each rule gets a new combination object so that terms are
                    ' never shared between rules.
                    cla = New FentaVan.Calculation.LoadCombination
                    ' The permanent case uses pSF.g unchanged in this rule. The other two rules of
                    ' each branch scale it by 0.89.
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, pSF.g))
                    ' Each variable case gets pSF.p * 0.7. For example, p = 1.5 gives 1.05 for
                    ' each of cases 2 to 5.
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(5, ELoadCaseType.peq, pSF.p * 0.7))
                    ' The snow case factor is p times Psi, where Psi is computed from the
                    ' characteristic snow value in kN/m². For example, p = 1.5 and Psi = 0.6 give
                    ' 0.9.
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(6, ELoadCaseType.peq, pSF.p * pSF.Psi(Snow.s0(Distributedload.kN_m2))))
                    ' The label is built separately from the terms and must be kept in step with
                    ' them by hand. Placeholders: {0} = g, {1} = p, {2} = 0.7, {3} = Psi, with '?'
                    ' between terms. With g = 1.2, p = 1.5 and Psi = 0.6 (as nf renders them), the
                    ' label reads 1.2*L1?1.5*0.7*L2?...?1.5*0.6*L6.
                    C1 = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{2}*L4?{1}*{2}*L5?{1}*{3}*L6",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.7.ToString(nf), pSF.Psi(Snow.s0(Distributedload.kN_m2)).ToString(nf)), cla)
                    ' Wraps the label and the terms into one rule and appends it to the shared
                    ' list. The order of appending sets the order of the rules: the Psi rule, then
                    ' the full-variable rule, then the full-snow rule.
                    BL.CombinationRules.Add(C1)

                    ' Second rule: the permanent case is scaled by 0.89, the variable cases get
                    ' the full p, and snow stays reduced by Psi. With g = 1.2 and p = 1.5, the
                    ' factors are 1.068, then 1.5 for each of cases 2 to 5, then 0.9 for snow.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, 0.89 * pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(5, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(6, ELoadCaseType.peq, pSF.p * pSF.Psi(Snow.s0(Distributedload.kN_m2))))
                    ' Here {2} is 0.89 and is written before {0}, so the first term reads
                    ' 0.89*g*L1. This placeholder order differs from the first rule's.
                    C1 = New LoadCombinationObjectTree(String.Format("{2}*{0}*L1?{1}*L2?{1}*L3?{1}*L4?{1}*L5?{1}*{3}*L6",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.89.ToString(nf), pSF.Psi(Snow.s0(Distributedload.kN_m2)).ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)

                    ' Third rule: reduced permanent factor, variable cases reduced by 0.7, and
                    ' snow at the full p. This makes snow the only case without a reduction.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, 0.89 * pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(5, ELoadCaseType.peq, pSF.p * 0.7))
                    ' Snow takes pSF.p directly here instead of p times Psi.
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(6, ELoadCaseType.peq, pSF.p))
                    ' In this label {2} is 0.7 again and {3} becomes 0.89, so the meaning of {3}
                    ' differs from the first two labels of the branch.
                    C1 = New LoadCombinationObjectTree(String.Format("{3}*{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{2}*L4?{1}*{2}*L5?{1}*L6",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.7.ToString(nf), 0.89.ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)
                    ' Returning after the third rule prevents any later maxLF check from adding a
                    ' second rule set.
                    Exit Sub
                End If


                ' Seven cases: the same three rules as the six-case branch, with one more variable
                ' case (cases 2 to 6), so snow moves to case 7.
                If FEM.maxLF = 7 Then
                    ' First rule for seven cases. With g = 1.2, p = 1.5 and Psi = 0.6, the factors
                    ' are 1.2, then 1.05 for cases 2 to 6, then 0.9 for case 7.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(5, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(6, ELoadCaseType.peq, pSF.p * 0.7))
                    ' Snow is case 7 here. Any change to the case count has to move the Psi factor
                    ' to the new last case, in both the terms and the label.
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(7, ELoadCaseType.peq, pSF.p * pSF.Psi(Snow.s0(Distributedload.kN_m2))))
                    ' This label has six '?'-separated terms after L1 and must match the seven
                    ' terms added above.
                    C1 = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{2}*L4?{1}*{2}*L5?{1}*{2}*L6?{1}*{3}*L7",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.7.ToString(nf), pSF.Psi(Snow.s0(Distributedload.kN_m2)).ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)

                    ' Second rule for seven cases: 0.89·g on case 1 and full p on cases 2 to 6,
                    ' with Psi kept on case 7.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, 0.89 * pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(5, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(6, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(7, ELoadCaseType.peq, pSF.p * pSF.Psi(Snow.s0(Distributedload.kN_m2))))
                    C1 = New LoadCombinationObjectTree(String.Format("{2}*{0}*L1?{1}*L2?{1}*L3?{1}*L4?{1}*L5?{1}*L6?{1}*{3}*L7",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.89.ToString(nf), pSF.Psi(Snow.s0(Distributedload.kN_m2)).ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)

                    ' Third rule for seven cases: variable cases 2 to 6 reduced by 0.7 and snow on
                    ' case 7 at the full p.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, 0.89 * pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(5, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(6, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(7, ELoadCaseType.peq, pSF.p))
                    C1 = New LoadCombinationObjectTree(String.Format("{3}*{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{2}*L4?{1}*{2}*L5?{1}*{2}*L6?{1}*L7",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.7.ToString(nf), 0.89.ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)
                    ' A seven-case rule set is complete, so the method returns.
                    Exit Sub
                End If

            Else


                ' Partial-area loading without a significant moment: five cases (variable cases 2
                ' to 4, snow case 5) or six cases (variable 2 to 5, snow 6).
                If FEM.maxLF = 5 Then
                    ' First five-case rule. Three variable cases at 0.7p and snow at p·Psi. With p
                    ' = 1.5 and Psi = 0.6, that gives 1.05, 1.05, 1.05 and then 0.9.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(5, ELoadCaseType.peq, pSF.p * pSF.Psi(Snow.s0(Distributedload.kN_m2))))
                    ' Label for five cases. The placeholder meanings match the first rule of the
                    ' moment branches.
                    C1 = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{2}*L4?{1}*{3}*L5",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.7.ToString(nf), pSF.Psi(Snow.s0(Distributedload.kN_m2)).ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)

                    ' Second five-case rule: 0.89·g, full p on cases 2 to 4, and Psi-reduced snow
                    ' on case 5.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, 0.89 * pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(5, ELoadCaseType.peq, pSF.p * pSF.Psi(Snow.s0(Distributedload.kN_m2))))
                    C1 = New LoadCombinationObjectTree(String.Format("{2}*{0}*L1?{1}*L2?{1}*L3?{1}*L4?{1}*{3}*L5",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.89.ToString(nf), pSF.Psi(Snow.s0(Distributedload.kN_m2)).ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)

                    ' Third five-case rule: 0.7p on cases 2 to 4 and the full p on case 5.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, 0.89 * pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(5, ELoadCaseType.peq, pSF.p))
                    C1 = New LoadCombinationObjectTree(String.Format("{3}*{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{2}*L4?{1}*L5",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.7.ToString(nf), 0.89.ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)
                    ' Return so that the six-case check below cannot also match.
                    Exit Sub
                End If


                ' Six cases without a significant moment. The terms and labels are identical to
                ' the six-case branch with a moment; only the situation that reaches them differs.
                If FEM.maxLF = 6 Then
                    ' First rule: g, then 0.7p on cases 2 to 5, then p·Psi on case 6.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(5, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(6, ELoadCaseType.peq, pSF.p * pSF.Psi(Snow.s0(Distributedload.kN_m2))))
                    C1 = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{2}*L4?{1}*{2}*L5?{1}*{3}*L6",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.7.ToString(nf), pSF.Psi(Snow.s0(Distributedload.kN_m2)).ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)

                    ' Second rule: 0.89·g, then p on cases 2 to 5, then p·Psi on case 6.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, 0.89 * pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(5, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(6, ELoadCaseType.peq, pSF.p * pSF.Psi(Snow.s0(Distributedload.kN_m2))))
                    C1 = New LoadCombinationObjectTree(String.Format("{2}*{0}*L1?{1}*L2?{1}*L3?{1}*L4?{1}*L5?{1}*{3}*L6",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.89.ToString(nf), pSF.Psi(Snow.s0(Distributedload.kN_m2)).ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)

                    ' Third rule: 0.89·g, then 0.7p on cases 2 to 5, then p on case 6.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, 0.89 * pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(5, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(6, ELoadCaseType.peq, pSF.p))
                    C1 = New LoadCombinationObjectTree(String.Format("{3}*{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{2}*L4?{1}*{2}*L5?{1}*L6",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.7.ToString(nf), 0.89.ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)
                    ' Done for this count. Counts other than 5 or 6 in this branch reach the end
                    ' without adding rules.
                    Exit Sub
                End If
            End If
        Else
            ' Full-area loading: the moment test again shifts the accepted counts by one, to 4 or
            ' 5 with a moment and 3 or 4 without.
            If Math.Abs(Loads.mR(LineMoment.kNm_m)) > Me.NullTolerance Then


                ' Four cases with a moment: variable cases 2 and 3, snow case 4.
                If FEM.maxLF = 4 Then
                    ' First rule. With g = 1.2, p = 1.5 and Psi = 0.6, the factors are 1.2, 1.05,
                    ' 1.05 and 0.9.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p * pSF.Psi(Snow.s0(Distributedload.kN_m2))))
                    ' Short label with three '?' separators, matching the four terms above.
                    C1 = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{3}*L4",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.7.ToString(nf), pSF.Psi(Snow.s0(Distributedload.kN_m2)).ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)

                    ' Second rule: 1.068 (0.89 × 1.2), 1.5, 1.5 and 0.9 for the same example
                    ' values.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, 0.89 * pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p * pSF.Psi(Snow.s0(Distributedload.kN_m2))))
                    C1 = New LoadCombinationObjectTree(String.Format("{2}*{0}*L1?{1}*L2?{1}*L3?{1}*{3}*L4",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.89.ToString(nf), pSF.Psi(Snow.s0(Distributedload.kN_m2)).ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)

                    ' Third rule: 1.068, 1.05, 1.05, then 1.5 on the snow case.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, 0.89 * pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p))
                    C1 = New LoadCombinationObjectTree(String.Format("{3}*{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*L4",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.7.ToString(nf), 0.89.ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)
                    ' Stops after three rules for four cases.
                    Exit Sub
                End If


                ' Five cases with a moment and full-area loading: variable cases 2 to 4, snow case
                ' 5.
                If FEM.maxLF = 5 Then
                    ' First rule for this count: g, then 0.7p three times, then p·Psi.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(5, ELoadCaseType.peq, pSF.p * pSF.Psi(Snow.s0(Distributedload.kN_m2))))
                    C1 = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{2}*L4?{1}*{3}*L5",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.7.ToString(nf), pSF.Psi(Snow.s0(Distributedload.kN_m2)).ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)

                    ' Second rule: 0.89·g, then p three times, then p·Psi.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, 0.89 * pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(5, ELoadCaseType.peq, pSF.p * pSF.Psi(Snow.s0(Distributedload.kN_m2))))
                    C1 = New LoadCombinationObjectTree(String.Format("{2}*{0}*L1?{1}*L2?{1}*L3?{1}*L4?{1}*{3}*L5",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.89.ToString(nf), pSF.Psi(Snow.s0(Distributedload.kN_m2)).ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)

                    ' Third rule: 0.89·g, then 0.7p three times, then p on the snow case.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, 0.89 * pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(5, ELoadCaseType.peq, pSF.p))
                    C1 = New LoadCombinationObjectTree(String.Format("{3}*{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{2}*L4?{1}*L5",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.7.ToString(nf), 0.89.ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)
                    ' Five-case rule set complete.
                    Exit Sub
                End If

            Else


                ' Smallest layout this builder accepts: three cases, with a single variable case 2
                ' and snow as case 3. Fewer cases produce no rules.
                If FEM.maxLF = 3 Then
                    ' First rule. With g = 1.2, p = 1.5 and Psi = 0.6, the factors are 1.2, 1.05
                    ' and 0.9.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p * pSF.Psi(Snow.s0(Distributedload.kN_m2))))
                    ' Label with two '?' separators. {2} and {3} carry 0.7 and Psi, as in the
                    ' other first rules.
                    C1 = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*{2}*L2?{1}*{3}*L3",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.7.ToString(nf), pSF.Psi(Snow.s0(Distributedload.kN_m2)).ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)

                    ' Second rule: 1.068 on case 1, 1.5 on case 2 and 0.9 on case 3 for the
                    ' example values.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, 0.89 * pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p * pSF.Psi(Snow.s0(Distributedload.kN_m2))))
                    C1 = New LoadCombinationObjectTree(String.Format("{2}*{0}*L1?{1}*L2?{1}*{3}*L3",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.89.ToString(nf), pSF.Psi(Snow.s0(Distributedload.kN_m2)).ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)

                    ' Third rule: 1.068 on case 1, 1.05 on case 2 and 1.5 on case 3.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, 0.89 * pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p))
                    C1 = New LoadCombinationObjectTree(String.Format("{3}*{0}*L1?{1}*{2}*L2?{1}*L3",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.7.ToString(nf), 0.89.ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)
                    ' Three-case set complete, so the method returns.
                    Exit Sub
                End If


                ' Four cases without a moment: variable cases 2 and 3 and snow case 4. This is the
                ' same pattern as the four-case moment branch.
                If FEM.maxLF = 4 Then
                    ' First rule: g, 0.7p, 0.7p, then p·Psi.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p * pSF.Psi(Snow.s0(Distributedload.kN_m2))))
                    C1 = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{3}*L4",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.7.ToString(nf), pSF.Psi(Snow.s0(Distributedload.kN_m2)).ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)

                    ' Second rule: 0.89·g, p, p, then p·Psi.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, 0.89 * pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p * pSF.Psi(Snow.s0(Distributedload.kN_m2))))
                    C1 = New LoadCombinationObjectTree(String.Format("{2}*{0}*L1?{1}*L2?{1}*L3?{1}*{3}*L4",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.89.ToString(nf), pSF.Psi(Snow.s0(Distributedload.kN_m2)).ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)

                    ' Third rule: 0.89·g, 0.7p, 0.7p, then p on the snow case.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, 0.89 * pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p))
                    C1 = New LoadCombinationObjectTree(String.Format("{3}*{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*L4",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.7.ToString(nf), 0.89.ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)
                    ' Last branch of this builder. A count outside 3 or 4 here leaves the bearing
                    ' list unchanged.
                    Exit Sub
                End If
            End If
        End If
    End Sub




    ''' <summary>
    ''' Builds combination rules for polygon loads. The three-rule pattern and the factors match the
    ''' non-polygon builder, but the accepted counts differ. Partial-area loading accepts 5 or 6
    ''' with a moment and 4 or 5 without. Full-area loading accepts 4 or 5 with a moment and 3 or 4
    ''' without. Any other maxLF adds no rules.
    ''' </summary>
    Private Sub CombiGenIsPolygonLoad()
        Dim pSF As PartialSafetyFactor_SWE
        pSF = Pos.Loads.GetComponent(Of PartialSafetyFactor_SWE)()
        Dim Snow As SnowLoad = Pos.Loads.GetComponent(Of SnowLoad)()
        Dim C1 As SellaVia.Calculation.LoadCombination
        ' The same shared bearing list as in the non-polygon builder, so both builders add to one
        ' rule collection.
        Dim BL As SellaVia.FEM.FemBearingList = SellaVia.FEM.FemBearingList.GetInstance()
        Dim cla As ILoadCombination
        Dim secFVL As Case5AreaLoadingSectioning = Pos.Loads.GetComponent(Of Case5AreaLoadingSectioning)()
        ' For polygon loads, partial-area loading adds only one case over full-area loading, not
        ' two as in the non-polygon builder.
        If secFVL.IsPartialAreaLoading Then
            ' The moment test uses the same tolerance comparison, and a significant moment again
            ' raises the expected count by one.
            If Math.Abs(Loads.mR(LineMoment.kNm_m)) > Me.NullTolerance Then


                ' Five cases: variable cases 2 to 4, snow case 5.
                If FEM.maxLF = 5 Then
                    ' First rule. With g = 1.2, p = 1.5 and Psi = 0.6, the factors are 1.2, 1.05
                    ' three times, then 0.9.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(5, ELoadCaseType.peq, pSF.p * pSF.Psi(Snow.s0(Distributedload.kN_m2))))
                    ' Label placeholders: {0} = g, {1} = p, {2} = 0.7, {3} = Psi. Keep them in
                    ' step with the terms if either side changes.
                    C1 = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{2}*L4?{1}*{3}*L5",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.7.ToString(nf), pSF.Psi(Snow.s0(Distributedload.kN_m2)).ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)

                    ' Second rule: 0.89·g and the full p on cases 2 to 4, with snow still reduced
                    ' by Psi.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, 0.89 * pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(5, ELoadCaseType.peq, pSF.p * pSF.Psi(Snow.s0(Distributedload.kN_m2))))
                    C1 = New LoadCombinationObjectTree(String.Format("{2}*{0}*L1?{1}*L2?{1}*L3?{1}*L4?{1}*{3}*L5",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.89.ToString(nf), pSF.Psi(Snow.s0(Distributedload.kN_m2)).ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)

                    ' Third rule: the variable cases go back to 0.7p and snow takes the full p. In
                    ' this label {3} holds 0.89.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, 0.89 * pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(5, ELoadCaseType.peq, pSF.p))
                    C1 = New LoadCombinationObjectTree(String.Format("{3}*{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{2}*L4?{1}*L5",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.7.ToString(nf), 0.89.ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)
                    ' Return after three rules so that the six-case check cannot also run.
                    Exit Sub
                End If


                ' Six cases: variable cases 2 to 5, snow case 6.
                If FEM.maxLF = 6 Then
                    ' First rule: g, then 0.7p on cases 2 to 5, then p·Psi on case 6.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(5, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(6, ELoadCaseType.peq, pSF.p * pSF.Psi(Snow.s0(Distributedload.kN_m2))))
                    C1 = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{2}*L4?{1}*{2}*L5?{1}*{3}*L6",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.7.ToString(nf), pSF.Psi(Snow.s0(Distributedload.kN_m2)).ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)

                    ' Second rule: 0.89·g, then p on cases 2 to 5, then p·Psi.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, 0.89 * pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(5, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(6, ELoadCaseType.peq, pSF.p * pSF.Psi(Snow.s0(Distributedload.kN_m2))))
                    C1 = New LoadCombinationObjectTree(String.Format("{2}*{0}*L1?{1}*L2?{1}*L3?{1}*L4?{1}*L5?{1}*{3}*L6",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.89.ToString(nf), pSF.Psi(Snow.s0(Distributedload.kN_m2)).ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)

                    ' Third rule: 0.89·g, then 0.7p on cases 2 to 5, then p on case 6.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, 0.89 * pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(5, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(6, ELoadCaseType.peq, pSF.p))
                    C1 = New LoadCombinationObjectTree(String.Format("{3}*{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{2}*L4?{1}*{2}*L5?{1}*L6",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.7.ToString(nf), 0.89.ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)
                    ' Six-case set complete.
                    Exit Sub
                End If
            Else


                ' Partial-area loading without a significant moment on a polygon load: four cases,
                ' with variable cases 2 and 3 and snow case 4.
                If FEM.maxLF = 4 Then
                    ' First rule. With the example values, the factors are 1.2, 1.05, 1.05 and
                    ' 0.9.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p * pSF.Psi(Snow.s0(Distributedload.kN_m2))))
                    C1 = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{3}*L4",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.7.ToString(nf), pSF.Psi(Snow.s0(Distributedload.kN_m2)).ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)

                    ' Second rule: 1.068, 1.5, 1.5 and 0.9 for the same example values.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, 0.89 * pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p * pSF.Psi(Snow.s0(Distributedload.kN_m2))))
                    C1 = New LoadCombinationObjectTree(String.Format("{2}*{0}*L1?{1}*L2?{1}*L3?{1}*{3}*L4",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.89.ToString(nf), pSF.Psi(Snow.s0(Distributedload.kN_m2)).ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)

                    ' Third rule: 1.068, 1.05, 1.05, then 1.5 on the snow case.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, 0.89 * pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p))
                    C1 = New LoadCombinationObjectTree(String.Format("{3}*{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*L4",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.7.ToString(nf), 0.89.ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)
                    ' Four-case set complete.
                    Exit Sub
                End If


                ' Five cases: variable cases 2 to 4, snow case 5.
                If FEM.maxLF = 5 Then
                    ' First rule: g, then 0.7p three times, then p·Psi.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(5, ELoadCaseType.peq, pSF.p * pSF.Psi(Snow.s0(Distributedload.kN_m2))))
                    C1 = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{2}*L4?{1}*{3}*L5",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.7.ToString(nf), pSF.Psi(Snow.s0(Distributedload.kN_m2)).ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)

                    ' Second rule: 0.89·g, then p three times, then p·Psi.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, 0.89 * pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(5, ELoadCaseType.peq, pSF.p * pSF.Psi(Snow.s0(Distributedload.kN_m2))))
                    C1 = New LoadCombinationObjectTree(String.Format("{2}*{0}*L1?{1}*L2?{1}*L3?{1}*L4?{1}*{3}*L5",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.89.ToString(nf), pSF.Psi(Snow.s0(Distributedload.kN_m2)).ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)

                    ' Third rule: 0.89·g, then 0.7p three times, then the full p on the snow case.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, 0.89 * pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(5, ELoadCaseType.peq, pSF.p))
                    C1 = New LoadCombinationObjectTree(String.Format("{3}*{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{2}*L4?{1}*L5",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.7.ToString(nf), 0.89.ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)
                    ' Five-case set complete. Other counts in this branch add nothing.
                    Exit Sub
                End If

            End If
        Else
            ' Full-area polygon loading with a significant moment accepts 4 or 5 cases. Without
            ' one, it accepts 3 or 4.
            If Math.Abs(Loads.mR(LineMoment.kNm_m)) > Me.NullTolerance Then


                ' Four cases: variable cases 2 and 3, snow case 4.
                If FEM.maxLF = 4 Then
                    ' First rule: g, 0.7p, 0.7p, then p·Psi.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p * pSF.Psi(Snow.s0(Distributedload.kN_m2))))
                    C1 = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{3}*L4",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.7.ToString(nf), pSF.Psi(Snow.s0(Distributedload.kN_m2)).ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)

                    ' Second rule: 0.89·g, p, p, then p·Psi.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, 0.89 * pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p * pSF.Psi(Snow.s0(Distributedload.kN_m2))))
                    C1 = New LoadCombinationObjectTree(String.Format("{2}*{0}*L1?{1}*L2?{1}*L3?{1}*{3}*L4",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.89.ToString(nf), pSF.Psi(Snow.s0(Distributedload.kN_m2)).ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)

                    ' Third rule: 0.89·g, 0.7p, 0.7p, then p on case 4.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, 0.89 * pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p))
                    C1 = New LoadCombinationObjectTree(String.Format("{3}*{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*L4",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.7.ToString(nf), 0.89.ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)
                    ' Four-case set complete.
                    Exit Sub
                End If


                ' Five cases: variable cases 2 to 4, snow case 5.
                If FEM.maxLF = 5 Then
                    ' First rule: g, then 0.7p on cases 2 to 4, then p·Psi on case 5.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(5, ELoadCaseType.peq, pSF.p * pSF.Psi(Snow.s0(Distributedload.kN_m2))))
                    C1 = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{2}*L4?{1}*{3}*L5",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.7.ToString(nf), pSF.Psi(Snow.s0(Distributedload.kN_m2)).ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)

                    ' Second rule: 0.89·g, then p on cases 2 to 4, then p·Psi.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, 0.89 * pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(5, ELoadCaseType.peq, pSF.p * pSF.Psi(Snow.s0(Distributedload.kN_m2))))
                    C1 = New LoadCombinationObjectTree(String.Format("{2}*{0}*L1?{1}*L2?{1}*L3?{1}*L4?{1}*{3}*L5",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.89.ToString(nf), pSF.Psi(Snow.s0(Distributedload.kN_m2)).ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)

                    ' Third rule: 0.89·g, then 0.7p on cases 2 to 4, then p on case 5.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, 0.89 * pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(5, ELoadCaseType.peq, pSF.p))
                    C1 = New LoadCombinationObjectTree(String.Format("{3}*{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{2}*L4?{1}*L5",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.7.ToString(nf), 0.89.ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)
                    ' Five-case set complete.
                    Exit Sub
                End If
            Else


                ' Three cases: one variable case and the snow case. This is the smallest polygon
                ' layout that produces rules.
                If FEM.maxLF = 3 Then
                    ' First rule. With g = 1.2, p = 1.5 and Psi = 0.6, the factors are 1.2, 1.05
                    ' and 0.9.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p * pSF.Psi(Snow.s0(Distributedload.kN_m2))))
                    C1 = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*{2}*L2?{1}*{3}*L3",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.7.ToString(nf), pSF.Psi(Snow.s0(Distributedload.kN_m2)).ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)

                    ' Second rule: 1.068, 1.5 and 0.9 for the same example values.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, 0.89 * pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p * pSF.Psi(Snow.s0(Distributedload.kN_m2))))
                    C1 = New LoadCombinationObjectTree(String.Format("{2}*{0}*L1?{1}*L2?{1}*{3}*L3",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.89.ToString(nf), pSF.Psi(Snow.s0(Distributedload.kN_m2)).ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)

                    ' Third rule: 1.068, 1.05, then 1.5 on the snow case.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, 0.89 * pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p))
                    C1 = New LoadCombinationObjectTree(String.Format("{3}*{0}*L1?{1}*{2}*L2?{1}*L3",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.7.ToString(nf), 0.89.ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)
                    ' Three-case set complete.
                    Exit Sub
                End If


                ' Four cases without a moment: variable cases 2 and 3, snow case 4.
                If FEM.maxLF = 4 Then
                    ' First rule: g, 0.7p, 0.7p, then p·Psi.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p * pSF.Psi(Snow.s0(Distributedload.kN_m2))))
                    C1 = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{3}*L4",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.7.ToString(nf), pSF.Psi(Snow.s0(Distributedload.kN_m2)).ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)

                    ' Second rule: 0.89·g, p, p, then p·Psi.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, 0.89 * pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p * pSF.Psi(Snow.s0(Distributedload.kN_m2))))
                    C1 = New LoadCombinationObjectTree(String.Format("{2}*{0}*L1?{1}*L2?{1}*L3?{1}*{3}*L4",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.89.ToString(nf), pSF.Psi(Snow.s0(Distributedload.kN_m2)).ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)

                    ' Third rule: 0.89·g, 0.7p, 0.7p, then p on the snow case.
                    cla = New FentaVan.Calculation.LoadCombination
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(1, ELoadCaseType.Gc, 0.89 * pSF.g))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(2, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(3, ELoadCaseType.peq, pSF.p * 0.7))
                    cla.SubLoadCaseTerms.Add(cla.CreateNewLoadCaseTerm(4, ELoadCaseType.peq, pSF.p))
                    C1 = New LoadCombinationObjectTree(String.Format("{3}*{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*L4",
                                                       pSF.g.ToString(nf), pSF.p.ToString(nf), 0.7.ToString(nf), 0.89.ToString(nf)), cla)
                    BL.CombinationRules.Add(C1)
                    ' Last branch of the polygon builder. Any count other than 3 or 4 here leaves
                    ' the bearing list unchanged.
                    Exit Sub
                End If
            End If
        End If
    End Sub

End Class
