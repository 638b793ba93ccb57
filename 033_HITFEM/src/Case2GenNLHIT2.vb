' Builds the FEM load cases and load combinations for a Case2 slab under the NL HIT2 rules,
' extending the inherited DIN generator. LoadGen lets the base class create its load cases first.
' It then appends nine line-load cases for the train load: three positions along a Y line near x =
' 0, three along an X line, and three along a Y line near x = B. CombiGen depends on that
' numbering: case 1 is permanent load, cases 2 to maxLF-9 are concurrent live loads, and the last
' nine are the train positions. From these it registers factored combination rules and two index
' groups on the FemBearingList instance, using the factors from the PartialSafetyFactor_NLHIT2
' component.
Imports SellaVia.Calculation
Imports SellaVia.Measurement
Imports SellaVia.FEM
Imports HIT.Contract
Imports HIT.Project
Imports FentaVan.Calculation


''' <summary>
''' Dieser Nachweiss kann nicht für hauptträger gerechnet werden.
''' für die max. forces wird daher der max.werte aufsummiert.
''' </summary>
<FemGenerationAttribute(1, "Case2", "NL HIT2")>
Public Class Case2GenNLHIT2 : Inherits Case2GenDIN
    Sub New(ByVal serviceContainer As System.IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    ''' <summary>
    ''' The base cases are generated first so that the refreshed maxLF counts them, and the train
    ''' cases are numbered directly after them.
    ''' </summary>
    Public Overrides Sub LoadGen()
        MyBase.LoadGen()

        Dim LoadsCase2to3 As LoadsCase2To3 = Pos.Loads.GetComponent(Of LoadsCase2To3)
        Dim TrainLoad As HIT.Project.LoadTrain = Pos.Loads.GetComponent(Of HIT.Project.LoadTrain)

        Dim L = Pos.Geometry.GetComponentObject(Of Case2SlabGeometrie)

        ' maxLF is refreshed here because the base call may have added cases. The train cases take
        ' numbers no to no+8, and CombiGen later addresses the train cases as maxLF-8 to maxLF.
        Me.FEM.SetMaxLoadCaseNumber()
        Dim no = Me.FEM.maxLF + 1

        ' Without offset modelling, the loaded length grows by ty and IsoWidth so the train can
        ' reach the ends of the modelled slab. For example, L = 6 m, ty = 0.3 m and IsoWidth = 0.1
        ' m give 6.4 m.
        Dim LfLenth = L.L(Linear.m)
        If Not ProgramProperties.FEM_with_Offset.UseOffset Then
            LfLenth = LfLenth + L.ty(Linear.m) + IsoWidth.Value(Linear.m)
        End If
        '3 positionen aufgrund der Drehung
        FemModeling.SetFreeLineLoad(no, "Y", TrainLoad.a(Linear.m), LfLenth - TrainLoad.l(Linear.m), TrainLoad.l(Linear.m), TrainLoad.q(Lineload.kN_m), False, "Lastzug", "LT")
        ' Centred position: starting at (LfLenth - l)/2 puts equal gaps on both sides. With
        ' LfLenth = 6.4 and l = 2.0 it starts at 2.2 and ends at 4.2, while the preceding case
        ' ends flush at 6.4 and the next starts at 0.
        FemModeling.SetFreeLineLoad(no + 1, "Y", TrainLoad.a(Linear.m), (LfLenth - TrainLoad.l(Linear.m)) / 2, TrainLoad.l(Linear.m), TrainLoad.q(Lineload.kN_m), False, "Lastzug", "LT")
        FemModeling.SetFreeLineLoad(no + 2, "Y", TrainLoad.a(Linear.m), 0, TrainLoad.l(Linear.m), TrainLoad.q(Lineload.kN_m), False, "Lastzug", "LT")

        ' The slab width sets the X-direction placements and the mirrored Y line.
        Dim Lb = L.B(Linear.m)
        ' Three X-direction positions at offset a: flush at 0, centred at (Lb - l)/2, and ending
        ' flush at Lb.
        FemModeling.SetFreeLineLoad(no + 3, "X", 0, TrainLoad.a(Linear.m), TrainLoad.l(Linear.m), TrainLoad.q(Lineload.kN_m), False, "Lastzug", "LT")
        FemModeling.SetFreeLineLoad(no + 4, "X", (Lb - TrainLoad.l(Linear.m)) / 2, TrainLoad.a(Linear.m), TrainLoad.l(Linear.m), TrainLoad.q(Lineload.kN_m), False, "Lastzug", "LT")
        FemModeling.SetFreeLineLoad(no + 5, "X", Lb - TrainLoad.l(Linear.m), TrainLoad.a(Linear.m), TrainLoad.l(Linear.m), TrainLoad.q(Lineload.kN_m), False, "Lastzug", "LT")

        ' Mirror of the first Y group at x = Lb - a, listed in reverse order (start, middle, end)
        ' as cases no+6 to no+8.
        FemModeling.SetFreeLineLoad(no + 6, "Y", Lb - TrainLoad.a(Linear.m), 0, TrainLoad.l(Linear.m), TrainLoad.q(Lineload.kN_m), False, "Lastzug", "LT")
        FemModeling.SetFreeLineLoad(no + 7, "Y", Lb - TrainLoad.a(Linear.m), (LfLenth - TrainLoad.l(Linear.m)) / 2, TrainLoad.l(Linear.m), TrainLoad.q(Lineload.kN_m), False, "Lastzug", "LT")
        FemModeling.SetFreeLineLoad(no + 8, "Y", Lb - TrainLoad.a(Linear.m), LfLenth - TrainLoad.l(Linear.m), TrainLoad.l(Linear.m), TrainLoad.q(Lineload.kN_m), False, "Lastzug", "LT")

    End Sub
    ''' <summary>
    ''' Each block below creates a fresh LoadCombination of factored load-case terms plus a text
    ''' label, wraps both in a LoadCombinationObjectTree and adds it to the rules. Case ranges come
    ''' from maxLF, so LoadGen must have run before this method.
    ''' </summary>
    Public Overrides Sub CombiGen()
        Dim psifactor As PartialSafetyFactor_NLHIT2 = Pos.Loads.GetComponent(Of PartialSafetyFactor_NLHIT2)
        Dim LoadsCase2to3 As LoadsCase2To3 = Pos.Loads.GetComponent(Of LoadsCase2To3)
        Dim combinationrule As SellaVia.Calculation.LoadCombination
        ' The instance comes from GetInstance, so the rules and groups are added to whatever that
        ' instance already holds.
        Dim combinations = FemBearingList.GetInstance()
        Dim st$ = String.Empty
        Dim M_combination As ILoadCombination
        Dim stV As String


        ' With maxLF = 11 there is a single live case, L2, and no bracket. For maxLF = 13 the else
        ' branch gives "{0}*L1+{1}*(L2?L3?L4)", where {0} and {1} are later filled with the
        ' permanent and live factor text.
        If Me.FEM.maxLF = 11 Then
            st = "{0}*L1?{1}*L2"
        Else
            st = "{0}*L1+{1}*(L2"
            For i = 3 To Me.FEM.maxLF - 9
                st += "?" + "L" + i.ToString
            Next
            st += ")"
        End If


        M_combination = New FentaVan.Calculation.LoadCombination
        ' Rule 1.1: permanent case 1 is factored by g, and every concurrent live case is factored
        ' by p.
        M_combination.SubLoadCaseTerms.Add(M_combination.CreateNewLoadCaseTerm(1, ELoadCaseType.Dauerlast, psifactor.g))
        For i = 2 To Me.FEM.maxLF - 9
            M_combination.SubLoadCaseTerms.Add(M_combination.CreateNewLoadCaseTerm(i, ELoadCaseType.gleichzeitige_Nutzlast, psifactor.p))
        Next
        combinationrule = New LoadCombinationObjectTree(String.Format(st, psifactor.g.ToString(nf), psifactor.p.ToString(nf)), M_combination)
        combinations.CombinationRules.Add(combinationrule)

        '1.2
        M_combination = New FentaVan.Calculation.LoadCombination
        ' Rule 1.2: gg on the permanent case; the live cases get the product p*Psi, which the
        ' label shows as the text "p*Psi".
        M_combination.SubLoadCaseTerms.Add(M_combination.CreateNewLoadCaseTerm(1, ELoadCaseType.Dauerlast, psifactor.gg))
        For i = 2 To Me.FEM.maxLF - 9
            M_combination.SubLoadCaseTerms.Add(M_combination.CreateNewLoadCaseTerm(i, ELoadCaseType.gleichzeitige_Nutzlast, psifactor.p * psifactor.Psi))
        Next
        combinationrule = New LoadCombinationObjectTree(String.Format(st, psifactor.gg.ToString(nf), String.Format("{0}*{1}", psifactor.p.ToString(nf), psifactor.Psi.ToString(nf))), M_combination)
        combinations.CombinationRules.Add(combinationrule)

        '1.3
        M_combination = New FentaVan.Calculation.LoadCombination
        ' Rule 1.3: permanent load is reduced to the fixed 0.9 while the live cases keep full p.
        M_combination.SubLoadCaseTerms.Add(M_combination.CreateNewLoadCaseTerm(1, ELoadCaseType.Dauerlast, 0.9))
        For i = 2 To Me.FEM.maxLF - 9
            M_combination.SubLoadCaseTerms.Add(M_combination.CreateNewLoadCaseTerm(i, ELoadCaseType.gleichzeitige_Nutzlast, psifactor.p))
        Next
        combinationrule = New LoadCombinationObjectTree(String.Format(st, 0.9.ToString(nf), psifactor.p.ToString(nf)), M_combination)
        combinations.CombinationRules.Add(combinationrule)

        '1.1.1
        M_combination = New FentaVan.Calculation.LoadCombination
        ' Rules 1.1.1 to 1.1.3 repeat the factor patterns of 1.1 to 1.3, but the second term acts
        ' on the nine train cases as schwere_Nutzlast instead of on the concurrent live cases.
        M_combination.SubLoadCaseTerms.Add(M_combination.CreateNewLoadCaseTerm(1, ELoadCaseType.Dauerlast, psifactor.g))

        For i = Me.FEM.maxLF - 8 To Me.FEM.maxLF
            M_combination.SubLoadCaseTerms.Add(M_combination.CreateNewLoadCaseTerm(i, ELoadCaseType.schwere_Nutzlast, psifactor.p))
        Next

        ' The train label is built separately because its case numbers start at maxLF-8. For maxLF
        ' = 11 it reads "g*L1+p*(L3|L4|...|L11)" with the factor values in place of g and p.
        stV = "{0}*L1+{1}*(L{2}"
        stV = String.Format(stV, psifactor.g.ToString(nf), psifactor.p.ToString(nf), Me.FEM.maxLF - 8)
        For i = Me.FEM.maxLF - 7 To Me.FEM.maxLF
            stV += String.Format("|L{0}", i)
        Next
        stV += ")"
        combinationrule = New LoadCombinationObjectTree(stV, M_combination)
        combinations.CombinationRules.Add(combinationrule)

        '1.1.2
        M_combination = New FentaVan.Calculation.LoadCombination
        ' Same as 1.1.1 with gg on the permanent case and p*Psi on each train case.
        M_combination.SubLoadCaseTerms.Add(M_combination.CreateNewLoadCaseTerm(1, ELoadCaseType.Dauerlast, psifactor.gg))

        For i = Me.FEM.maxLF - 8 To Me.FEM.maxLF
            M_combination.SubLoadCaseTerms.Add(M_combination.CreateNewLoadCaseTerm(i, ELoadCaseType.schwere_Nutzlast, psifactor.p * psifactor.Psi))
        Next


        stV = "{0}*L1+{1}*(L{2}"
        stV = String.Format(stV, psifactor.gg.ToString(nf), String.Format("{0}*{1}", psifactor.p.ToString(nf), psifactor.Psi.ToString(nf)), Me.FEM.maxLF - 8)
        For i = Me.FEM.maxLF - 7 To Me.FEM.maxLF
            stV += String.Format("|L{0}", i)
        Next
        stV += ")"
        combinationrule = New LoadCombinationObjectTree(stV, M_combination)
        combinations.CombinationRules.Add(combinationrule)

        '1.1.3
        M_combination = New FentaVan.Calculation.LoadCombination
        ' The fixed 0.9 on the permanent case with full p on the train cases, mirroring rule 1.3.
        M_combination.SubLoadCaseTerms.Add(M_combination.CreateNewLoadCaseTerm(1, ELoadCaseType.Dauerlast, 0.9))
        For i = Me.FEM.maxLF - 8 To Me.FEM.maxLF
            M_combination.SubLoadCaseTerms.Add(M_combination.CreateNewLoadCaseTerm(i, ELoadCaseType.schwere_Nutzlast, psifactor.p))
        Next
        stV = "{0}*L1+{1}*(L{2}"
        stV = String.Format(stV, 0.9.ToString(nf), psifactor.p.ToString(nf), Me.FEM.maxLF - 8)
        For i = Me.FEM.maxLF - 7 To Me.FEM.maxLF
            stV += String.Format("|L{0}", i)
        Next
        stV += ")"
        combinationrule = New LoadCombinationObjectTree(stV, M_combination)
        combinations.CombinationRules.Add(combinationrule)

        '2.1.1
        M_combination = New FentaVan.Calculation.LoadCombination
        ' Rules 2.1.x take the permanent case unfactored. The live factor is mf in 2.1.1, 1 in
        ' 2.1.2 and Psi in 2.1.3.
        M_combination.SubLoadCaseTerms.Add(M_combination.CreateNewLoadCaseTerm(1, ELoadCaseType.Dauerlast, 1))
        For i = 2 To Me.FEM.maxLF - 9
            M_combination.SubLoadCaseTerms.Add(M_combination.CreateNewLoadCaseTerm(i, ELoadCaseType.gleichzeitige_Nutzlast, psifactor.mf))
        Next
        combinationrule = New LoadCombinationObjectTree(String.Format(st, 1.0.ToString(nf), String.Format("{0}*{1}", 1.0.ToString(nf), psifactor.mf.ToString(nf))), M_combination)
        combinations.CombinationRules.Add(combinationrule)

        '2.1.2
        M_combination = New FentaVan.Calculation.LoadCombination
        M_combination.SubLoadCaseTerms.Add(M_combination.CreateNewLoadCaseTerm(1, ELoadCaseType.Dauerlast, 1))
        For i = 2 To Me.FEM.maxLF - 9
            M_combination.SubLoadCaseTerms.Add(M_combination.CreateNewLoadCaseTerm(i, ELoadCaseType.gleichzeitige_Nutzlast, 1))
        Next
        combinationrule = New LoadCombinationObjectTree(String.Format(st, 1.0.ToString(nf), 1.0.ToString(nf)), M_combination)
        combinations.CombinationRules.Add(combinationrule)

        '2.1.3
        M_combination = New FentaVan.Calculation.LoadCombination
        M_combination.SubLoadCaseTerms.Add(M_combination.CreateNewLoadCaseTerm(1, ELoadCaseType.Dauerlast, 1))
        For i = 2 To Me.FEM.maxLF - 9
            M_combination.SubLoadCaseTerms.Add(M_combination.CreateNewLoadCaseTerm(i, ELoadCaseType.gleichzeitige_Nutzlast, 1 * psifactor.Psi))
        Next
        combinationrule = New LoadCombinationObjectTree(String.Format(st, 1.0.ToString(nf), String.Format("{0}*{1}", 1.0.ToString(nf), psifactor.Psi.ToString(nf))), M_combination)
        combinations.CombinationRules.Add(combinationrule)

        '2.1.1V
        M_combination = New FentaVan.Calculation.LoadCombination
        ' Rules 2.1.1V and 2.1.2V apply factors 1 and Psi to the train cases. Unlike the live-load
        ' rules, no mf variant is built for them.
        M_combination.SubLoadCaseTerms.Add(M_combination.CreateNewLoadCaseTerm(1, ELoadCaseType.Dauerlast, 1))
        For i = Me.FEM.maxLF - 8 To Me.FEM.maxLF
            M_combination.SubLoadCaseTerms.Add(M_combination.CreateNewLoadCaseTerm(i, ELoadCaseType.schwere_Nutzlast, 1))
        Next

        stV = "{0}*L1+{1}*(L{2}"
        stV = String.Format(stV, 1.0.ToString(nf), 1.0.ToString(nf), Me.FEM.maxLF - 8)
        For i = Me.FEM.maxLF - 7 To Me.FEM.maxLF
            stV += String.Format("|L{0}", i)
        Next
        stV += ")"

        combinationrule = New LoadCombinationObjectTree(stV, M_combination)
        combinations.CombinationRules.Add(combinationrule)

        '2.1.2V
        M_combination = New FentaVan.Calculation.LoadCombination
        M_combination.SubLoadCaseTerms.Add(M_combination.CreateNewLoadCaseTerm(1, ELoadCaseType.Dauerlast, 1))
        For i = Me.FEM.maxLF - 8 To Me.FEM.maxLF
            M_combination.SubLoadCaseTerms.Add(M_combination.CreateNewLoadCaseTerm(i, ELoadCaseType.schwere_Nutzlast, 1 * psifactor.Psi))
        Next
        stV = "{0}*L1+{1}*(L{2}"
        stV = String.Format(stV, 1.0.ToString(nf), String.Format("{0}*{1}", 1.0.ToString(nf), psifactor.Psi.ToString(nf)), Me.FEM.maxLF - 8)
        For i = Me.FEM.maxLF - 7 To Me.FEM.maxLF
            stV += String.Format("|L{0}", i)
        Next
        stV += ")"


        combinationrule = New LoadCombinationObjectTree(stV, M_combination)
        combinations.CombinationRules.Add(combinationrule)

        ' The groups hold indices 0 to 10, one for each of the eleven rules added above in order.
        ' The first seven (1.1 to 1.3, 1.1.1 to 1.1.3 and 2.1.1) fall into Group1, and the
        ' remaining four into Group2.
        Dim Group1 = New List(Of Integer)
        Dim Group2 = New List(Of Integer)
        For i = 0 To 6
            Group1.Add(i)
        Next
        For i = 7 To 10
            Group2.Add(i)
        Next
        combinations.CombinationGroups.Add(Group1)
        combinations.CombinationGroups.Add(Group2)
    End Sub
End Class
