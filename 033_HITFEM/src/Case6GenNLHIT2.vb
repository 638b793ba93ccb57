' Adds an NL HIT2 variant of the Case6 DIN generation. After the base loads are built, LoadGen
' adds nine free line loads of a load train, three along each of three lines across the slab mesh,
' each in its own new load case. CombiGen then builds eleven combination rules and takes its
' factors from the NL HIT2 partial safety factor component. The rules cover three sets of load
' cases: the permanent cases 1 and 2, the variable cases from 3 to nine below the highest case,
' and the nine line-load cases. CombiGen relies on LoadGen having run first, so that the line
' loads hold the last nine case numbers up to FEM.maxLF. The rules are then split by position into
' two combination groups.
Imports SellaVia.Calculation
Imports SellaVia.FEM
Imports SellaVia.Measurement
Imports HIT.Project
Imports FentaVan.Extensions
Imports FentaVan.Calculation

<FemGenerationAttribute(1, "Case6", "NL HIT2")>
Public Class Case6GenNLHIT2 : Inherits Case6GenDIN
#Region "Constructor"
    Public Sub New(serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub
#End Region
#Region "Generation"

#Region "Load"
    Public Overrides Sub LoadGen()
        ' The base loads are created first, so the line-load cases below are numbered after every
        ' case they define.
        MyBase.LoadGen()
        Dim Load As LoadTrain = Pos.Loads.GetComponent(Of LoadTrain)
        Dim slabGeom As Case2SlabGeometrie = Pos.Geometry.GetComponent(Of Case2SlabGeometrie)
        ' Refreshing the highest case number before reading it makes maxLF one past the last
        ' existing case; for example, if the base cases end at 5, the nine line loads take cases 6
        ' to 14.
        FEM.SetMaxLoadCaseNumber()
        Dim maxLF As Integer = FEM.maxLF + 1
        Dim direction As String = "Y"
        ' The Y extent of the mesh is taken as the distance from node 1 to node nKy.
        Dim l As Double = FEM.Knoten(FEM.nKy).Y - FEM.Knoten(1).Y
        ' Along Y, the start offsets l - Load.l, (l - Load.l)/2 and 0 place the train flush with
        ' the far edge, centred, or at the near edge; with l = 10 and Load.l = 4 they are 6, 3 and
        ' 0.
        FemModeling.SetFreeLineLoad(maxLF, direction, Load.a(Linear.m), l - Load.l(Linear.m), Load.l(Linear.m), Load.q(Lineload.kN_m), False, "Lastzug", "LT")
        FemModeling.SetFreeLineLoad(maxLF + 1, direction, Load.a(Linear.m), (l - Load.l(Linear.m)) / 2, Load.l(Linear.m), Load.q(Lineload.kN_m), False, "Lastzug", "LT")
        FemModeling.SetFreeLineLoad(maxLF + 2, direction, Load.a(Linear.m), 0, Load.l(Linear.m), Load.q(Lineload.kN_m), False, "Lastzug", "LT")
        Dim d As String = "X"
        ' The X extent uses node nKy*(nKx-1)+1, which, with nodes numbered in columns of nKy as
        ' the Y extent also assumes, is the first node of the last column; for nKy = 5 and nKx = 4
        ' that is node 16.
        Dim l2 As Double = FEM.Knoten(FEM.nKy * (FEM.nKx - 1) + 1).X - FEM.Knoten(1).X
        ' These three X-direction loads lie at offset Load.a in Y and take the start, centre and
        ' end positions in X, mirroring the Y-direction set.
        FemModeling.SetFreeLineLoad(maxLF + 3, d, 0, Load.a(Linear.m), Load.l(Linear.m), Load.q(Lineload.kN_m), False, "Lastzug", "LT")
        FemModeling.SetFreeLineLoad(maxLF + 4, d, (l2 - Load.l(Linear.m)) / 2, Load.a(Linear.m), Load.l(Linear.m), Load.q(Lineload.kN_m), False, "Lastzug", "LT")
        FemModeling.SetFreeLineLoad(maxLF + 5, d, l2 - Load.l(Linear.m), Load.a(Linear.m), Load.l(Linear.m), Load.q(Lineload.kN_m), False, "Lastzug", "LT")
        ' The last three loads repeat the first Y-direction set on the opposite side, at l2 -
        ' Load.a, in reverse order.
        FemModeling.SetFreeLineLoad(maxLF + 6, direction, l2 - Load.a(Linear.m), 0, Load.l(Linear.m), Load.q(Lineload.kN_m), False, "Lastzug", "LT")
        FemModeling.SetFreeLineLoad(maxLF + 7, direction, l2 - Load.a(Linear.m), (l - Load.l(Linear.m)) / 2, Load.l(Linear.m), Load.q(Lineload.kN_m), False, "Lastzug", "LT")
        FemModeling.SetFreeLineLoad(maxLF + 8, direction, l2 - Load.a(Linear.m), l - Load.l(Linear.m), Load.l(Linear.m), Load.q(Lineload.kN_m), False, "Lastzug", "LT")
    End Sub
#End Region

#Region "Combination"
    Public Overrides Sub CombiGen()

        ' Every factor except the fixed 0.9 and 1.0 values comes from this component: g, gg, p,
        ' Psi and mf.
        Dim gp As PartialSafetyFactor_NLHIT2 = Pos.Loads.GetComponent(Of PartialSafetyFactor_NLHIT2)
        Dim comblist As FemBearingList = FemBearingList.GetInstance
        Dim combi As ILoadCombination
        Dim Combination As SellaVia.Calculation.LoadCombination


        ' The label lists the variable cases joined with "?", so maxLF = 14 gives
        ' "{0}*(L1+L2)+{1}*(L3?L4?L5)". If maxLF - 9 is below 3, no case is added and the brackets
        ' stay empty.
        Dim combiPattern As String = "{0}*(L1+L2)+{1}*("
        For iL = 3 To FEM.maxLF - 9
            If iL = 3 Then
                combiPattern &= "L" & iL.ToString
            Else
                combiPattern &= "?L" & iL.ToString
            End If
        Next
        combiPattern &= ")"

        '1. Combination
        combi = New FentaVan.Calculation.LoadCombination
        ' Cases 1 and 2 are always the permanent pair, with one common factor in each rule.
        combi.SubLoadCaseTerms.Add(combi.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, gp.g))
        combi.SubLoadCaseTerms.Add(combi.CreateNewLoadCaseTerm(2, ELoadCaseType.Permanent, gp.g))
        ' The range stops nine below maxLF so that the nine line-load cases from LoadGen are left
        ' out of these rules.
        For iL = 3 To FEM.maxLF - 9 'only the Lastklassen
            combi.SubLoadCaseTerms.Add(combi.CreateNewLoadCaseTerm(iL, ELoadCaseType.Variable, gp.p))
        Next iL
        ' The label text repeats the factors used in the terms, formatted with nf, so it must be
        ' kept in step with the terms above if a factor changes.
        Combination = New LoadCombinationObjectTree(String.Format(combiPattern, gp.g.ToString(nf), gp.p.ToString(nf)), combi)
        comblist.CombinationRules.Add(Combination)

        '2. Combination
        combi = New FentaVan.Calculation.LoadCombination
        combi.SubLoadCaseTerms.Add(combi.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, gp.gg))
        combi.SubLoadCaseTerms.Add(combi.CreateNewLoadCaseTerm(2, ELoadCaseType.Permanent, gp.gg))
        For iL = 3 To FEM.maxLF - 9 'only the Lastklassen
            ' The variable factor is the product p*Psi; the label shows it as "p*Psi" rather than
            ' as the product.
            combi.SubLoadCaseTerms.Add(combi.CreateNewLoadCaseTerm(iL, ELoadCaseType.Variable, gp.p * gp.Psi))
        Next iL
        Combination = New LoadCombinationObjectTree(String.Format(combiPattern, gp.gg.ToString(nf), String.Format("{0}*{1}", gp.p.ToString(nf), gp.Psi.ToString(nf))), combi)
        comblist.CombinationRules.Add(Combination)

        '3. Combination
        combi = New FentaVan.Calculation.LoadCombination
        ' A fixed permanent factor of 0.9 is used instead of a component value, with the full
        ' variable factor p.
        combi.SubLoadCaseTerms.Add(combi.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 0.9))
        combi.SubLoadCaseTerms.Add(combi.CreateNewLoadCaseTerm(2, ELoadCaseType.Permanent, 0.9))
        For iL = 3 To FEM.maxLF - 9 'only the Lastklassen
            combi.SubLoadCaseTerms.Add(combi.CreateNewLoadCaseTerm(iL, ELoadCaseType.Variable, gp.p))
        Next iL
        Combination = New LoadCombinationObjectTree(String.Format(combiPattern, 0.9.ToString(nf), gp.p.ToString(nf)), combi)
        comblist.CombinationRules.Add(Combination)

        '======================================================================================================
        '------------------------------------------FM----------------------------------------------------------
        '======================================================================================================
        '4. Combination
        combi = New FentaVan.Calculation.LoadCombination
        combi.SubLoadCaseTerms.Add(combi.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, gp.g))
        combi.SubLoadCaseTerms.Add(combi.CreateNewLoadCaseTerm(2, ELoadCaseType.Permanent, gp.g))
        ' The nine line-load cases are added as Temporary terms, while the other variable cases
        ' are Variable.
        For iL = FEM.maxLF - 8 To FEM.maxLF
            combi.SubLoadCaseTerms.Add(combi.CreateNewLoadCaseTerm(iL, ELoadCaseType.Temporary, gp.p))
        Next iL
        ' The line-load cases are joined with "|", starting at the first case; with maxLF = 14
        ' this gives "...*(L6|L7|...|L14)".
        Dim sCombiFM As String = String.Format("{0}*(L1+L2)+{1}*(L{2}", gp.g.ToString(nf), gp.p.ToString(nf), FEM.maxLF - 8)
        For iL = FEM.maxLF - 7 To FEM.maxLF
            sCombiFM &= String.Format("|L{0}", iL)
        Next iL
        sCombiFM &= ")"
        Combination = New LoadCombinationObjectTree(sCombiFM, combi)
        comblist.CombinationRules.Add(Combination)

        '5. Combination
        combi = New FentaVan.Calculation.LoadCombination
        combi.SubLoadCaseTerms.Add(combi.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, gp.gg))
        combi.SubLoadCaseTerms.Add(combi.CreateNewLoadCaseTerm(2, ELoadCaseType.Permanent, gp.gg))
        For iL = FEM.maxLF - 8 To FEM.maxLF
            combi.SubLoadCaseTerms.Add(combi.CreateNewLoadCaseTerm(iL, ELoadCaseType.Temporary, gp.p * gp.Psi))
        Next iL
        sCombiFM = String.Format("{0}*(L1+L2)+{1}*(L{2}", gp.gg.ToString(nf), String.Format("{0}*{1}", gp.p.ToString(nf), gp.Psi.ToString(nf)), FEM.maxLF - 8)
        For iL = FEM.maxLF - 7 To FEM.maxLF
            sCombiFM &= String.Format("|L{0}", iL)
        Next iL
        sCombiFM &= ")"
        Combination = New LoadCombinationObjectTree(sCombiFM, combi)
        comblist.CombinationRules.Add(Combination)

        '6. Combination
        combi = New FentaVan.Calculation.LoadCombination
        combi.SubLoadCaseTerms.Add(combi.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 0.9))
        combi.SubLoadCaseTerms.Add(combi.CreateNewLoadCaseTerm(2, ELoadCaseType.Permanent, 0.9))
        For iL = FEM.maxLF - 8 To FEM.maxLF
            combi.SubLoadCaseTerms.Add(combi.CreateNewLoadCaseTerm(iL, ELoadCaseType.Temporary, gp.p))
        Next iL
        sCombiFM = String.Format("{0}*(L1+L2)+{1}*(L{2}", 0.9.ToString(nf), gp.p.ToString(nf), FEM.maxLF - 8)
        For iL = FEM.maxLF - 7 To FEM.maxLF
            sCombiFM &= String.Format("|L{0}", iL)
        Next iL
        sCombiFM &= ")"
        Combination = New LoadCombinationObjectTree(sCombiFM, combi)
        comblist.CombinationRules.Add(Combination)
        '======================================================================================================
        '------------------------------------------FM----------------------------------------------------------
        '======================================================================================================
        '7. Combination
        combi = New FentaVan.Calculation.LoadCombination
        ' Rules 7 to 11 use a permanent factor of 1.0; rule 7 scales the variable cases by mf
        ' alone, and its label shows it as "1*mf".
        combi.SubLoadCaseTerms.Add(combi.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.0))
        combi.SubLoadCaseTerms.Add(combi.CreateNewLoadCaseTerm(2, ELoadCaseType.Permanent, 1.0))
        For iL = 3 To FEM.maxLF - 9 'only the Lastklassen
            combi.SubLoadCaseTerms.Add(combi.CreateNewLoadCaseTerm(iL, ELoadCaseType.Variable, gp.mf))
        Next iL
        Combination = New LoadCombinationObjectTree(String.Format(combiPattern, 1.0.ToString(nf), String.Format("{0}*{1}", 1.0.ToString(nf), gp.mf.ToString(nf))), combi)
        comblist.CombinationRules.Add(Combination)

        '8. Combination
        combi = New FentaVan.Calculation.LoadCombination
        combi.SubLoadCaseTerms.Add(combi.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.0))
        combi.SubLoadCaseTerms.Add(combi.CreateNewLoadCaseTerm(2, ELoadCaseType.Permanent, 1.0))
        For iL = 3 To FEM.maxLF - 9 'only the Lastklassen
            combi.SubLoadCaseTerms.Add(combi.CreateNewLoadCaseTerm(iL, ELoadCaseType.Variable, 1.0))
        Next iL
        Combination = New LoadCombinationObjectTree(String.Format(combiPattern, 1.0.ToString(nf), 1.0.ToString(nf)), combi)
        comblist.CombinationRules.Add(Combination)

        '9. Combination
        combi = New FentaVan.Calculation.LoadCombination
        combi.SubLoadCaseTerms.Add(combi.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.0))
        combi.SubLoadCaseTerms.Add(combi.CreateNewLoadCaseTerm(2, ELoadCaseType.Permanent, 1.0))
        For iL = 3 To FEM.maxLF - 9 'only the Lastklassen
            ' 1.0 * gp.Psi is simply Psi; the label keeps the "1*Psi" form.
            combi.SubLoadCaseTerms.Add(combi.CreateNewLoadCaseTerm(iL, ELoadCaseType.Variable, 1.0 * gp.Psi))
        Next iL
        Combination = New LoadCombinationObjectTree(String.Format(combiPattern, 1.0.ToString(nf), String.Format("{0}*{1}", 1.0.ToString(nf), gp.Psi.ToString(nf))), combi)
        comblist.CombinationRules.Add(Combination)

        '10. Combination
        combi = New FentaVan.Calculation.LoadCombination
        combi.SubLoadCaseTerms.Add(combi.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.0))
        combi.SubLoadCaseTerms.Add(combi.CreateNewLoadCaseTerm(2, ELoadCaseType.Permanent, 1.0))
        ' Rules 10 and 11 repeat the unit-factor pattern for the line-load cases, with factors 1.0
        ' and Psi.
        For iL = FEM.maxLF - 8 To FEM.maxLF
            combi.SubLoadCaseTerms.Add(combi.CreateNewLoadCaseTerm(iL, ELoadCaseType.Temporary, 1.0))
        Next iL
        sCombiFM = String.Format("{0}*(L1+L2)+{1}*(L{2}", 1.0.ToString(nf), 1.0.ToString(nf), FEM.maxLF - 8)
        For iL = FEM.maxLF - 7 To FEM.maxLF
            sCombiFM &= String.Format("|L{0}", iL)
        Next iL
        sCombiFM &= ")"
        Combination = New LoadCombinationObjectTree(sCombiFM, combi)
        comblist.CombinationRules.Add(Combination)

        '11. Combination
        combi = New FentaVan.Calculation.LoadCombination
        combi.SubLoadCaseTerms.Add(combi.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.0))
        combi.SubLoadCaseTerms.Add(combi.CreateNewLoadCaseTerm(2, ELoadCaseType.Permanent, 1.0))
        For iL = FEM.maxLF - 8 To FEM.maxLF
            combi.SubLoadCaseTerms.Add(combi.CreateNewLoadCaseTerm(iL, ELoadCaseType.Temporary, 1.0 * gp.Psi))
        Next iL
        sCombiFM = String.Format("{0}*(L1+L2)+{1}*(L{2}", 1.0.ToString(nf), String.Format("{0}*{1}", 1.0.ToString(nf), gp.Psi.ToString(nf)), FEM.maxLF - 8)
        For iL = FEM.maxLF - 7 To FEM.maxLF
            sCombiFM &= String.Format("|L{0}", iL)
        Next iL
        sCombiFM &= ")"
        Combination = New LoadCombinationObjectTree(sCombiFM, combi)
        comblist.CombinationRules.Add(Combination)

        'Combigroups
        Dim ListGrZust = New List(Of Integer)
        Dim ListGebrZust = New List(Of Integer)
        For i = 0 To 6
            ListGrZust.Add(i)
        Next
        For i = 7 To 10
            ListGebrZust.Add(i)
        Next
        ' The groups are added in this order, so the group of rules 1 to 7 comes before the group
        ' of rules 8 to 11.
        comblist.CombinationGroups.Add(ListGrZust)
        comblist.CombinationGroups.Add(ListGebrZust)

    End Sub
#End Region

#End Region

End Class
