' Adds two snow load cases to the FEM model after the inherited load generation, then registers
' three load combinations that mix those snow cases with the earlier cases. LoadGen must run
' before CombiGen. LoadGen appends the snow cases right after the highest existing case number,
' and CombiGen chooses its branch from FEM.maxLF and treats the last two cases as snow. The snow
' area is split along Y, at the left bearing node or else at the middle node of a column. Each
' combination goes into the CombinationRules of FemBearingList.GetInstance, with a text form that
' repeats the same factors.
Imports SellaVia.Common.Extension
Imports SellaVia.FEM
Imports SellaVia.Measurement
Imports HIT.Project


''' <summary>
''' The attribute ties this generator to number 1, the key "Case6" and the label "SWE EC2 HIT2".
''' </summary>
<FemGenerationAttribute(1, "Case6", "SWE EC2 HIT2")>
Public Class Case6GenSWEEC2
    Inherits Case6GenDIN


    ''' <summary>
    ''' Hands the service provider straight to Case6GenDIN; this class sets up no state of its own.
    ''' </summary>
    Public Sub New(serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    ''' <summary>
    ''' Runs the inherited load generation first so the base cases exist, then adds two snow cases
    ''' of equal intensity (MueSnow times s0 in kN/m²) that span the full X width, one below a Y
    ''' split and one above it.
    ''' </summary>
    Public Overrides Sub LoadGen()
        MyBase.LoadGen()
        Dim LCSnow As Integer
        Dim MainSnowLast As SnowLoad = Pos.Loads.GetComponent(Of SnowLoad)
        ' LCSnow is derived from maxLF, so maxLF has to count the cases the base class just
        ' created; if those end at case 5, the snow cases become 6 and 7.
        FEM.SetMaxLoadCaseNumber()
        LCSnow = FEM.maxLF + 1
        Dim pSf As PartialSafetyFactor_SWE = Pos.Loads.GetComponent(Of PartialSafetyFactor_SWE)

        ' L1 is the X distance from node 1 to node nK - nKy + 1; the index assumes nKy nodes per
        ' column, so with nK = 45 and nKy = 9 it reads node 37, the first node of the last column.
        Dim L1 As Double = FEM.Knoten(FEM.nK - FEM.nKy + 1).X - FEM.Knoten(1).X
        ' L2 is the Y distance from node 1 to node nKy, the last node of the first column under
        ' the same numbering; it is the upper Y bound of the second snow area.
        Dim L2 As Double = FEM.Knoten(FEM.nKy).Y - FEM.Knoten(1).Y
        ' ZweiteZone holds the split as a Y distance measured from node 1.
        Dim ZweiteZone As Double = 0
        ' X0 shifts both snow areas so they start at node 1's X and end at X0 + L1.
        Dim X0 As Double = FEM.Knoten(1).X
        ' A value of 0 means there is no left bearing node. ZweiteZone then stays 0 and
        ' the split falls back to the middle node.
        If FEFirstNodeBearingLeft > 0 Then ZweiteZone = FEM.Knoten(FEFirstNodeBearingLeft).Y - FEM.Knoten(1).Y
        ' The bearing split is used only when it lies more than 0.1 above node 1, so a difference
        ' of 0.1 or less falls back to the middle node like a missing bearing.
        If ZweiteZone > 0.1 Then
            ' The lower area runs from Y 0 to ZweiteZone and the upper from ZweiteZone to L2; both
            ' carry the same value, so each combination can weight the two halves separately.
            FemModeling.SetPartAreaLoad(LCSnow, pSf.MueSnow * MainSnowLast.s0(Distributedload.kN_m2), X0, 0, X0 + L1, ZweiteZone, "Schneelast", "p")
            FemModeling.SetPartAreaLoad(LCSnow + 1, pSf.MueSnow * MainSnowLast.s0(Distributedload.kN_m2), X0, ZweiteZone, X0 + L1, L2, "Schneelast", "p")
        Else
            ' Halves round away from zero, so nKy = 9 picks node 5 and nKy = 11
            ' picks node 6.
            Dim mid As Double = FEM.Knoten(Convert.ToInt32(Math.Round(FEM.nKy / 2, MidpointRounding.AwayFromZero))).Y
            ' Both branches fill the same two case numbers, LCSnow and LCSnow + 1, so CombiGen
            ' sees the same case layout whichever split was taken.
            FemModeling.SetPartAreaLoad(LCSnow, pSf.MueSnow * MainSnowLast.s0(Distributedload.kN_m2), X0, 0, X0 + L1, mid, "Schneelast", "p")
            FemModeling.SetPartAreaLoad(LCSnow + 1, pSf.MueSnow * MainSnowLast.s0(Distributedload.kN_m2), X0, mid, X0 + L1, L2, "Schneelast", "p")
        End If
    End Sub

    ''' <summary>
    ''' Builds three combinations for each accepted case count, each as a list of terms (case
    ''' number, a 0 or 1 argument, factor) plus a text tree with the same factors separated by "?".
    ''' The base CombiGen is not called, so only these rules are added by this override.
    ''' </summary>
    Public Overrides Sub CombiGen()
        Dim pSf As PartialSafetyFactor_SWE = Pos.Loads.GetComponent(Of PartialSafetyFactor_SWE)
        Dim MainSnowLast As SnowLoad = Pos.Loads.GetComponent(Of SnowLoad)
        Dim combinationTree As SellaVia.Calculation.LoadCombination
        ' Rules are only appended to ulsRules.CombinationRules; nothing in this method removes
        ' earlier entries.
        Dim ulsRules As FemBearingList = FemBearingList.GetInstance
        Dim combination As FentaVan.Calculation.ILoadCombination

        ' The line moment mR in kN·m/m decides which case counts are accepted: 7 or 8 when its
        ' size exceeds NullTolerance, otherwise 6 or 7. Any other maxLF adds no rules. In every
        ' branch cases 1 and 2 take g and the last two cases are the snow cases from LoadGen.
        If Math.Abs(Loads.mR(LineMoment.kNm_m)) > NullTolerance Then
            ' With 7 cases, 1 and 2 take g, 3 to 5 take p, and 6 and 7 are the snow cases.
            If FEM.maxLF = 7 Then
                ' Case 1
                combination = New FentaVan.Calculation.LoadCombination()
                ' Case 1 applies full g to cases 1 and 2, 0.7 times p to the middle cases, and p
                ' times Psi(s0) to the snow cases; with p = 1.5 the middle factor is 1.05.
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(1, 0, pSf.g))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(2, 0, pSf.g))
                ' The second argument changes from 0 to 1 here and stays 1 for every later term in
                ' all combinations of this method.
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(3, 1, pSf.p * 0.7))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(4, 1, pSf.p * 0.7))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(5, 1, pSf.p * 0.7))
                ' Psi is evaluated from the snow value s0 in kN/m², so the snow factor follows the
                ' project's snow load; the same product is computed again for each snow term and
                ' for the text.
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(6, 1, pSf.p * pSf.Psi(MainSnowLast.s0(Distributedload.kN_m2))))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(7, 1, pSf.p * pSf.Psi(MainSnowLast.s0(Distributedload.kN_m2))))
                ' The text mirrors the terms: {0} is g, {1} is p, {2} is 0.7 and {3} is Psi(s0),
                ' each formatted with nf, and "(L1+L2)" puts one factor on both first cases. With
                ' g = 1.35 and p = 1.5 it would start "1.35*(L1+L2)?1.5*0.7*L3", subject to nf.
                combinationTree = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{0}*(L1+L2)?{1}*{2}*L3?{1}*{2}*L4?{1}*{2}*L5?{1}*{3}*L6?{1}*{3}*L7", pSf.g.ToString(nf), pSf.p.ToString(nf), 0.7.ToString(nf), pSf.Psi(MainSnowLast.s0(Distributedload.kN_m2)).ToString(nf)), combination)
                ' The tree is built around the combination object, so the terms and their text
                ' enter the rule list together.
                ulsRules.CombinationRules.Add(combinationTree)

                ' Case 2
                combination = New FentaVan.Calculation.LoadCombination()
                ' Case 2 lowers cases 1 and 2 to 0.89 times g, applies full p to cases 3 to 5, and
                ' keeps the snow cases at p times Psi.
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(1, 0, 0.89 * pSf.g))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(2, 0, 0.89 * pSf.g))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(3, 1, pSf.p))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(4, 1, pSf.p))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(5, 1, pSf.p))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(6, 1, pSf.p * pSf.Psi(MainSnowLast.s0(Distributedload.kN_m2))))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(7, 1, pSf.p * pSf.Psi(MainSnowLast.s0(Distributedload.kN_m2))))
                ' Here {2} is 0.89 and leads the string, so the text starts with 0.89 times g on
                ' (L1+L2).
                combinationTree = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{2}*{0}*(L1+L2)?{1}*L3?{1}*L4?{1}*L5?{1}*{3}*L6?{1}*{3}*L7", pSf.g.ToString(nf), pSf.p.ToString(nf), 0.89.ToString(nf), pSf.Psi(MainSnowLast.s0(Distributedload.kN_m2)).ToString(nf)), combination)
                ulsRules.CombinationRules.Add(combinationTree)

                ' Case 3
                combination = New FentaVan.Calculation.LoadCombination()
                ' Case 3 keeps 0.89 times g and 0.7 times p on cases 3 to 5, but applies full p to
                ' snow cases 6 and 7.
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(1, 0, 0.89 * pSf.g))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(2, 0, 0.89 * pSf.g))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(3, 1, pSf.p * 0.7))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(4, 1, pSf.p * 0.7))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(5, 1, pSf.p * 0.7))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(6, 1, pSf.p))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(7, 1, pSf.p))
                ' In this call {3} is 0.89 and {2} is 0.7, so the placeholders differ from Case 2
                ' even though the text again starts with the 0.89 factor.
                combinationTree = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{3}*{0}*(L1+L2)?{1}*{2}*L3?{1}*{2}*L4?{1}*{2}*L5?{1}*L6?{1}*L7", pSf.g.ToString(nf), pSf.p.ToString(nf), 0.7.ToString(nf), 0.89.ToString(nf)), combination)
                ulsRules.CombinationRules.Add(combinationTree)


            ElseIf FEM.maxLF = 8 Then
                ' Case 1
                combination = New FentaVan.Calculation.LoadCombination()
                ' With 8 cases, 3 to 6 sit between the g cases and snow cases 7 and 8; the three
                ' patterns match the 7-case branch with one more middle term.
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(1, 0, pSf.g))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(2, 0, pSf.g))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(3, 1, pSf.p * 0.7))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(4, 1, pSf.p * 0.7))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(5, 1, pSf.p * 0.7))
                ' Case 6 is now a middle case at 0.7 times p rather than a snow case.
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(6, 1, pSf.p * 0.7))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(7, 1, pSf.p * pSf.Psi(MainSnowLast.s0(Distributedload.kN_m2))))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(8, 1, pSf.p * pSf.Psi(MainSnowLast.s0(Distributedload.kN_m2))))
                ' The text gains L6 with the 0.7 factor and moves the Psi terms to L7 and L8.
                combinationTree = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{0}*(L1+L2)?{1}*{2}*L3?{1}*{2}*L4?{1}*{2}*L5?{1}*{2}*L6?{1}*{3}*L7?{1}*{3}*L8", pSf.g.ToString(nf), pSf.p.ToString(nf), 0.7.ToString(nf), pSf.Psi(MainSnowLast.s0(Distributedload.kN_m2)).ToString(nf)), combination)
                ulsRules.CombinationRules.Add(combinationTree)

                ' Case 2
                combination = New FentaVan.Calculation.LoadCombination()
                ' Case 2 with 8 cases: 0.89 times g on cases 1 and 2, full p on 3 to 6, and
                ' Psi-reduced snow on 7 and 8.
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(1, 0, 0.89 * pSf.g))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(2, 0, 0.89 * pSf.g))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(3, 1, pSf.p))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(4, 1, pSf.p))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(5, 1, pSf.p))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(6, 1, pSf.p))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(7, 1, pSf.p * pSf.Psi(MainSnowLast.s0(Distributedload.kN_m2))))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(8, 1, pSf.p * pSf.Psi(MainSnowLast.s0(Distributedload.kN_m2))))
                ' The 0.89 factor is placeholder {2} and is printed ahead of g, as in the 7-case
                ' Case 2.
                combinationTree = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{2}*{0}*(L1+L2)?{1}*L3?{1}*L4?{1}*L5?{1}*L6?{1}*{3}*L7?{1}*{3}*L8", pSf.g.ToString(nf), pSf.p.ToString(nf), 0.89.ToString(nf), pSf.Psi(MainSnowLast.s0(Distributedload.kN_m2)).ToString(nf)), combination)
                ulsRules.CombinationRules.Add(combinationTree)

                ' Case 3
                combination = New FentaVan.Calculation.LoadCombination()
                ' Case 3 with 8 cases keeps 0.89 times g and 0.7 times p on 3 to 6, and applies
                ' full p to snow cases 7 and 8.
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(1, 0, 0.89 * pSf.g))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(2, 0, 0.89 * pSf.g))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(3, 1, pSf.p * 0.7))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(4, 1, pSf.p * 0.7))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(5, 1, pSf.p * 0.7))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(6, 1, pSf.p * 0.7))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(7, 1, pSf.p))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(8, 1, pSf.p))
                ' {3} is 0.89 and {2} is 0.7 here, matching the placeholders of the other Case 3
                ' texts.
                combinationTree = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{3}*{0}*(L1+L2)?{1}*{2}*L3?{1}*{2}*L4?{1}*{2}*L5?{1}*{2}*L6?{1}*L7?{1}*L8", pSf.g.ToString(nf), pSf.p.ToString(nf), 0.7.ToString(nf), 0.89.ToString(nf)), combination)
                ulsRules.CombinationRules.Add(combinationTree)

            End If

        Else
            ' Without a moment, the 6-case layout has only cases 3 and 4 between the g cases and
            ' snow cases 5 and 6.
            If FEM.maxLF = 6 Then
                ' Case 1
                combination = New FentaVan.Calculation.LoadCombination()
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(1, 0, pSf.g))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(2, 0, pSf.g))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(3, 1, pSf.p * 0.7))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(4, 1, pSf.p * 0.7))
                ' Snow cases are 5 and 6 in this layout, so the Psi factor moves to them.
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(5, 1, pSf.p * pSf.Psi(MainSnowLast.s0(Distributedload.kN_m2))))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(6, 1, pSf.p * pSf.Psi(MainSnowLast.s0(Distributedload.kN_m2))))
                ' The text lists L3 to L6 only, matching the six terms above.
                combinationTree = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{0}*(L1+L2)?{1}*{2}*L3?{1}*{2}*L4?{1}*{3}*L5?{1}*{3}*L6", pSf.g.ToString(nf), pSf.p.ToString(nf), 0.7.ToString(nf), pSf.Psi(MainSnowLast.s0(Distributedload.kN_m2)).ToString(nf)), combination)
                ulsRules.CombinationRules.Add(combinationTree)

                ' Case 2
                combination = New FentaVan.Calculation.LoadCombination()
                ' Case 2 with 6 cases: 0.89 times g on 1 and 2, full p on 3 and 4, and Psi-reduced
                ' snow on 5 and 6.
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(1, 0, 0.89 * pSf.g))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(2, 0, 0.89 * pSf.g))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(3, 1, pSf.p))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(4, 1, pSf.p))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(5, 1, pSf.p * pSf.Psi(MainSnowLast.s0(Distributedload.kN_m2))))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(6, 1, pSf.p * pSf.Psi(MainSnowLast.s0(Distributedload.kN_m2))))
                combinationTree = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{2}*{0}*(L1+L2)?{1}*L3?{1}*L4?{1}*{3}*L5?{1}*{3}*L6", pSf.g.ToString(nf), pSf.p.ToString(nf), 0.89.ToString(nf), pSf.Psi(MainSnowLast.s0(Distributedload.kN_m2)).ToString(nf)), combination)
                ulsRules.CombinationRules.Add(combinationTree)

                ' Case 3
                combination = New FentaVan.Calculation.LoadCombination()
                ' Case 3 with 6 cases applies 0.7 times p to cases 3 and 4 and full p to snow
                ' cases 5 and 6.
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(1, 0, 0.89 * pSf.g))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(2, 0, 0.89 * pSf.g))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(3, 1, pSf.p * 0.7))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(4, 1, pSf.p * 0.7))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(5, 1, pSf.p))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(6, 1, pSf.p))
                combinationTree = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{3}*{0}*(L1+L2)?{1}*{2}*L3?{1}*{2}*L4?{1}*L5?{1}*L6", pSf.g.ToString(nf), pSf.p.ToString(nf), 0.7.ToString(nf), 0.89.ToString(nf)), combination)
                ulsRules.CombinationRules.Add(combinationTree)


            ElseIf FEM.maxLF = 7 Then
                ' Case 1
                combination = New FentaVan.Calculation.LoadCombination()
                ' Without a moment, the 7-case branch builds the same terms and text as the 7-case
                ' branch taken with a moment.
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(1, 0, pSf.g))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(2, 0, pSf.g))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(3, 1, pSf.p * 0.7))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(4, 1, pSf.p * 0.7))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(5, 1, pSf.p * 0.7))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(6, 1, pSf.p * pSf.Psi(MainSnowLast.s0(Distributedload.kN_m2))))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(7, 1, pSf.p * pSf.Psi(MainSnowLast.s0(Distributedload.kN_m2))))
                combinationTree = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{0}*(L1+L2)?{1}*{2}*L3?{1}*{2}*L4?{1}*{2}*L5?{1}*{3}*L6?{1}*{3}*L7", pSf.g.ToString(nf), pSf.p.ToString(nf), 0.7.ToString(nf), pSf.Psi(MainSnowLast.s0(Distributedload.kN_m2)).ToString(nf)), combination)
                ulsRules.CombinationRules.Add(combinationTree)

                ' Case 2
                combination = New FentaVan.Calculation.LoadCombination()
                ' Same Case 2 weights as in the moment branch: 0.89 times g, full p on 3 to 5, and
                ' Psi on 6 and 7.
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(1, 0, 0.89 * pSf.g))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(2, 0, 0.89 * pSf.g))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(3, 1, pSf.p))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(4, 1, pSf.p))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(5, 1, pSf.p))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(6, 1, pSf.p * pSf.Psi(MainSnowLast.s0(Distributedload.kN_m2))))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(7, 1, pSf.p * pSf.Psi(MainSnowLast.s0(Distributedload.kN_m2))))
                combinationTree = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{2}*{0}*(L1+L2)?{1}*L3?{1}*L4?{1}*L5?{1}*{3}*L6?{1}*{3}*L7", pSf.g.ToString(nf), pSf.p.ToString(nf), 0.89.ToString(nf), pSf.Psi(MainSnowLast.s0(Distributedload.kN_m2)).ToString(nf)), combination)
                ulsRules.CombinationRules.Add(combinationTree)

                ' Case 3
                combination = New FentaVan.Calculation.LoadCombination()
                ' Same Case 3 weights as in the moment branch: 0.7 times p on 3 to 5 and full p on
                ' the snow cases.
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(1, 0, 0.89 * pSf.g))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(2, 0, 0.89 * pSf.g))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(3, 1, pSf.p * 0.7))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(4, 1, pSf.p * 0.7))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(5, 1, pSf.p * 0.7))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(6, 1, pSf.p))
                combination.SubLoadCaseTerms.Add(combination.CreateNewLoadCaseTerm(7, 1, pSf.p))
                combinationTree = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{3}*{0}*(L1+L2)?{1}*{2}*L3?{1}*{2}*L4?{1}*{2}*L5?{1}*L6?{1}*L7", pSf.g.ToString(nf), pSf.p.ToString(nf), 0.7.ToString(nf), 0.89.ToString(nf)), combination)
                ' Like every accepted branch, this one ends after three rules; a maxLF outside 6
                ' and 7 here leaves the list unchanged.
                ulsRules.CombinationRules.Add(combinationTree)
            End If
        End If

    End Sub


End Class
