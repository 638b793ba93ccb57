' Builds the load cases and load combinations for the Swedish EC2 variant of Case 2 on top of
' Case2GenDIN. LoadGen lets the base class create its load cases, then appends one snow area load
' as the next free case number. CombiGen reads FEM.maxLF to decide how many cases to combine, so
' it relies on LoadGen having run first. Each combination is built twice, once as an
' ILoadCombination holding factored terms and once as a formula string, and the two are paired in
' a LoadCombinationObjectTree. That tree is appended to the shared FemBearingList.
Imports FentaVan.Calculation
Imports SellaVia.Calculation
Imports SellaVia.FEM
Imports HIT.Project
Imports HIT.Project.HITProjectTools
Imports SellaVia.Measurement
Imports HIT.Contract

<FemGeneration(1, "Case2", "SWE EC2 HIT2")>
Public Class Case2GenSWEEC2
    Inherits Case2GenDIN

    ''' <summary>
    ''' Adds no state of its own; the service container goes straight to Case2GenDIN.
    ''' </summary>
    Public Sub New(serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    ''' <summary>
    ''' The base loads must exist before the snow case is numbered, so MyBase.LoadGen runs first.
    ''' </summary>
    Public Overrides Sub LoadGen()

        MyBase.LoadGen()

        Dim LoadsCase2to3 As LoadsCase2To3 = Pos.Loads.GetComponent(Of LoadsCase2To3)
        Dim snowLoad As SnowLoad = Pos.Loads.GetComponent(Of SnowLoad)

        ' maxLF is read on the next line, so the snow case number comes from the state this call
        ' leaves behind.
        FEM.SetMaxLoadCaseNumber()

        ' If the base class produced cases 1 to 3, maxLF is 3 and the snow load goes into case 4.
        Dim lf As Integer = FEM.maxLF + 1  'Schneelast
        Dim PartialFacors As PartialSafetyFactor_SWE = Pos.Loads.GetComponent(Of PartialSafetyFactor_SWE)

        ' The area load is the characteristic snow value s0 in kN/m² scaled by MueSnow. For
        ' example, MueSnow 0.8 and s0 2.0 kN/m² give 1.6 kN/m² on case lf.
        SetAreaLoad(lf, PartialFacors.MueSnow * snowLoad.s0(Distributedload.kN_m2), "Schneelast", "p")

    End Sub

    ''' <summary>
    ''' Case 1 is always the permanent term and the highest-numbered case is always the snow term.
    ''' The cases between them are ordinary variable loads. The numeric factors in each LC term must
    ''' match the numbers written into its formula string, so a change to one needs the same change
    ''' in the other.
    ''' </summary>
    Public Overrides Sub CombiGen()
        Dim partials As PartialSafetyFactor_SWE = Pos.Loads.GetComponent(Of PartialSafetyFactor_SWE)
        Dim LoadsCase2to3 As LoadsCase2To3 = Pos.Loads.GetComponent(Of LoadsCase2To3)
        Dim snowLoad As SnowLoad = Pos.Loads.GetComponent(Of SnowLoad)

        Dim kombinationRule As SellaVia.Calculation.LoadCombination
        ' Rules are only appended to this shared instance, and nothing here clears it, so each
        ' call of CombiGen adds another full set.
        Dim FB As FemBearingList = FemBearingList.GetInstance

        Dim LC As FentaVan.Calculation.ILoadCombination

        ' A nonzero edge moment mR means the base generator made one more load case. That is why
        ' this branch expects 4 or 5 cases while the other expects 3 or 4. Any other maxLF in
        ' either branch adds no rules.
        If Math.Abs(LoadsCase2to3.mR(LineMoment.kNm_m)) > NullTolerance Then

            ' Four cases: L1 permanent, L2 and L3 variable, L4 snow.
            If Me.FEM.maxLF = 4 Then
                ' First rule: full g on L1, both variable cases at p·0.7, and snow at p·Psi(s0).
                ' With g = 1.2 and p = 1.5, L2 and L3 each get 1.05.
                LC = New FentaVan.Calculation.LoadCombination
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(1, ELoadCaseType.Normal, partials.g))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, partials.p * 0.7))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, partials.p * 0.7))
                ' Psi is evaluated from the snow value s0 itself, so the snow factor changes with
                ' the site's snow load.
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, partials.p * partials.Psi(snowLoad.s0(Distributedload.kN_m2))))
                ' Placeholders map as {0} = g, {1} = p, {2} = 0.7 and {3} = Psi, so "{1}*{2}*L2"
                ' renders as p·0.7 on L2, matching the LC term above.
                kombinationRule = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{3}*L4", _
                                                                              partials.g.ToString(nf), _
                                                                              partials.p.ToString(nf), _
                                                                              0.7.ToString(nf), _
                                                                              partials.Psi(snowLoad.s0(Distributedload.kN_m2)).ToString(nf)), LC)
                FB.CombinationRules.Add(kombinationRule)

                ' Second rule: g reduced by 0.89 on L1, the variable cases at full p, and snow
                ' still at p·Psi.
                LC = New FentaVan.Calculation.LoadCombination
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(1, ELoadCaseType.Normal, 0.89 * partials.g))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, partials.p))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, partials.p))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, partials.p * partials.Psi(snowLoad.s0(Distributedload.kN_m2))))
                ' The placeholder order differs from the first rule because {2} now carries 0.89.
                ' The string therefore starts with "{2}*{0}*L1", that is 0.89·g.
                kombinationRule = New LoadCombinationObjectTree(String.Format("{2}*{0}*L1?{1}*L2?{1}*L3?{1}*{3}*L4", _
                                                                              partials.g.ToString(nf), _
                                                                              partials.p.ToString(nf), _
                                                                              0.89.ToString(nf), _
                                                                              partials.Psi(snowLoad.s0(Distributedload.kN_m2)).ToString(nf)), LC)
                FB.CombinationRules.Add(kombinationRule)

                ' Third rule: reduced g, variable cases at p·0.7, and the snow case at full p.
                LC = New FentaVan.Calculation.LoadCombination
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(1, ELoadCaseType.Normal, 0.89 * partials.g))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, partials.p * 0.7))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, partials.p * 0.7))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, partials.p))
                ' Here {2} is 0.7 and {3} is 0.89, so the L1 prefix uses {3}.
                kombinationRule = New LoadCombinationObjectTree(String.Format("{3}*{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*L4", _
                                                                              partials.g.ToString(nf), _
                                                                              partials.p.ToString(nf), _
                                                                              0.7.ToString(nf), _
                                                                              0.89.ToString(nf)), LC)
                FB.CombinationRules.Add(kombinationRule)

                ' Fourth rule: L1 at factor 1 and every variable case, snow included, at 0.3.
                LC = New FentaVan.Calculation.LoadCombination
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(1, ELoadCaseType.Normal, 1))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, 0.3))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, 0.3))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, 0.3))
                ' The range L2:L4 covers the same cases that get 0.3 in the terms above.
                kombinationRule = New LoadCombinationObjectTree(String.Format("L1+{0}*(L2:L4)", _
                                                                              0.3.ToString(nf)), LC)
                FB.CombinationRules.Add(kombinationRule)
            ElseIf Me.FEM.maxLF = 5 Then
                LC = New FentaVan.Calculation.LoadCombination
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(1, ELoadCaseType.Normal, partials.g))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, partials.p * 0.7))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, partials.p * 0.7))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, partials.p * 0.7))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(5, ELoadCaseType.Variable, partials.p * partials.Psi(snowLoad.s0(Distributedload.kN_m2))))
                ' The extra "?{1}*{2}*L4" is the only difference from the four-case string, and it
                ' matches the added term for case 4.
                kombinationRule = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{2}*L4?{1}*{3}*L5", _
                                                                              partials.g.ToString(nf), _
                                                                              partials.p.ToString(nf), _
                                                                              0.7.ToString(nf), _
                                                                              partials.Psi(snowLoad.s0(Distributedload.kN_m2)).ToString(nf)), LC)
                FB.CombinationRules.Add(kombinationRule)

                LC = New FentaVan.Calculation.LoadCombination
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(1, ELoadCaseType.Normal, 0.89 * partials.g))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, partials.p))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, partials.p))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, partials.p))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(5, ELoadCaseType.Variable, partials.p * partials.Psi(snowLoad.s0(Distributedload.kN_m2))))
                ' As in the four-case block, {2} is 0.89 here, so L1 gets 0.89·g while L2 to L4
                ' get plain p.
                kombinationRule = New LoadCombinationObjectTree(String.Format("{2}*{0}*L1?{1}*L2?{1}*L3?{1}*L4?{1}*{3}*L5", _
                                                                              partials.g.ToString(nf), _
                                                                              partials.p.ToString(nf), _
                                                                              0.89.ToString(nf), _
                                                                              partials.Psi(snowLoad.s0(Distributedload.kN_m2)).ToString(nf)), LC)
                FB.CombinationRules.Add(kombinationRule)

                LC = New FentaVan.Calculation.LoadCombination
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(1, ELoadCaseType.Normal, 0.89 * partials.g))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, partials.p * 0.7))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, partials.p * 0.7))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, partials.p * 0.7))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(5, ELoadCaseType.Variable, partials.p))
                ' {3} = 0.89 and {2} = 0.7, so the variable cases get p·0.7 and L5 gets full p.
                kombinationRule = New LoadCombinationObjectTree(String.Format("{3}*{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{2}*L4?{1}*L5", _
                                                                              partials.g.ToString(nf), _
                                                                              partials.p.ToString(nf), _
                                                                              0.7.ToString(nf), _
                                                                              0.89.ToString(nf)), LC)
                FB.CombinationRules.Add(kombinationRule)

                LC = New FentaVan.Calculation.LoadCombination
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(1, ELoadCaseType.Normal, 1))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, 0.3))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, 0.3))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, 0.3))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(5, ELoadCaseType.Variable, 0.3))
                ' L2:L5 must span every case that got 0.3 above.
                kombinationRule = New LoadCombinationObjectTree(String.Format("L1+{0}*(L2:L5)", _
                                                                              0.3.ToString(nf)), LC)
                FB.CombinationRules.Add(kombinationRule)
            End If

        Else

            ' Without an edge moment there is one case fewer: three cases means L1 permanent, L2
            ' variable, L3 snow.
            If Me.FEM.maxLF = 3 Then

                ' Same first rule, shortened: g on L1, p·0.7 on L2, p·Psi(s0) on L3.
                LC = New FentaVan.Calculation.LoadCombination
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(1, ELoadCaseType.Normal, partials.g))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, partials.p * 0.7))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, partials.p * partials.Psi(snowLoad.s0(Distributedload.kN_m2))))
                kombinationRule = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*{2}*L2?{1}*{3}*L3", _
                                                                              partials.g.ToString(nf), _
                                                                              partials.p.ToString(nf), _
                                                                              0.7.ToString(nf), _
                                                                              partials.Psi(snowLoad.s0(Distributedload.kN_m2)).ToString(nf)), LC)
                FB.CombinationRules.Add(kombinationRule)

                LC = New FentaVan.Calculation.LoadCombination
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(1, ELoadCaseType.Normal, 0.89 * partials.g))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, partials.p))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, partials.p * partials.Psi(snowLoad.s0(Distributedload.kN_m2))))
                ' Reduced g (0.89·g) on L1, full p on L2, p·Psi on L3. {2} carries 0.89 here.
                kombinationRule = New LoadCombinationObjectTree(String.Format("{2}*{0}*L1?{1}*L2?{1}*{3}*L3", _
                                                                              partials.g.ToString(nf), _
                                                                              partials.p.ToString(nf), _
                                                                              0.89.ToString(nf), _
                                                                              partials.Psi(snowLoad.s0(Distributedload.kN_m2)).ToString(nf)), LC)
                FB.CombinationRules.Add(kombinationRule)

                LC = New FentaVan.Calculation.LoadCombination
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(1, ELoadCaseType.Normal, 0.89 * partials.g))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, partials.p * 0.7))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, partials.p))
                ' With a single variable case, only L2 gets p·0.7 and the snow case L3 gets full
                ' p.
                kombinationRule = New LoadCombinationObjectTree(String.Format("{3}*{0}*L1?{1}*{2}*L2?{1}*L3", _
                                                                              partials.g.ToString(nf), _
                                                                              partials.p.ToString(nf), _
                                                                              0.7.ToString(nf), _
                                                                              0.89.ToString(nf)), LC)
                FB.CombinationRules.Add(kombinationRule)

                LC = New FentaVan.Calculation.LoadCombination
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(1, ELoadCaseType.Normal, 1))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, 0.3))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, 0.3))
                ' The 0.3 range ends at L3 because that is the highest case in this branch.
                kombinationRule = New LoadCombinationObjectTree(String.Format("L1+{0}*(L2:L3)", _
                                                                              0.3.ToString(nf)), LC)
                FB.CombinationRules.Add(kombinationRule)
            ElseIf Me.FEM.maxLF = 4 Then

                ' Four cases without edge moment. The rules are identical to the four-case block
                ' of the moment branch, so a change to one block belongs in the other too.
                LC = New FentaVan.Calculation.LoadCombination
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(1, ELoadCaseType.Normal, partials.g))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, partials.p * 0.7))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, partials.p * 0.7))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, partials.p * partials.Psi(snowLoad.s0(Distributedload.kN_m2))))
                kombinationRule = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{3}*L4", _
                                                                              partials.g.ToString(nf), _
                                                                              partials.p.ToString(nf), _
                                                                              0.7.ToString(nf), _
                                                                              partials.Psi(snowLoad.s0(Distributedload.kN_m2)).ToString(nf)), LC)
                FB.CombinationRules.Add(kombinationRule)

                LC = New FentaVan.Calculation.LoadCombination
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(1, ELoadCaseType.Normal, 0.89 * partials.g))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, partials.p))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, partials.p))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, partials.p * partials.Psi(snowLoad.s0(Distributedload.kN_m2))))
                kombinationRule = New LoadCombinationObjectTree(String.Format("{2}*{0}*L1?{1}*L2?{1}*L3?{1}*{3}*L4", _
                                                                              partials.g.ToString(nf), _
                                                                              partials.p.ToString(nf), _
                                                                              0.89.ToString(nf), _
                                                                              partials.Psi(snowLoad.s0(Distributedload.kN_m2)).ToString(nf)), LC)
                FB.CombinationRules.Add(kombinationRule)

                LC = New FentaVan.Calculation.LoadCombination
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(1, ELoadCaseType.Normal, 0.89 * partials.g))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, partials.p * 0.7))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, partials.p * 0.7))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, partials.p))
                kombinationRule = New LoadCombinationObjectTree(String.Format("{3}*{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*L4", _
                                                                              partials.g.ToString(nf), _
                                                                              partials.p.ToString(nf), _
                                                                              0.7.ToString(nf), _
                                                                              0.89.ToString(nf)), LC)
                FB.CombinationRules.Add(kombinationRule)

                LC = New FentaVan.Calculation.LoadCombination
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(1, ELoadCaseType.Normal, 1))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, 0.3))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, 0.3))
                LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, 0.3))
                kombinationRule = New LoadCombinationObjectTree(String.Format("L1+{0}*(L2:L4)", _
                                                                              0.3.ToString(nf)), LC)
                FB.CombinationRules.Add(kombinationRule)

            End If
        End If

    End Sub

End Class
