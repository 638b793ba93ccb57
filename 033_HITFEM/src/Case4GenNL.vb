' Builds load-train line loads and load combinations for a slab FEM model, on top of the base
' generator. LoadGen runs the base generation and then adds six free line-load cases after the
' current highest case number. Three of these loads run along X and three along Y, placed at the
' start, the middle and the far end of the mesh. CombiGen expects maxLF to end at those six cases.
' It writes factored and unfactored combinations into the shared FemBearingList, then records two
' groups of rule positions.
Imports HIT.Project
Imports SellaVia.FEM
Imports FentaVan.Calculation
Imports SellaVia.Measurement
Imports SellaVia.Calculation
Imports FentaVan.Extensions

<FemGenerationAttribute(1, "Case4", "NL")>
Public Class Case4GenNL
    Inherits Case4GenDIN

    Sub New(serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    Overrides Sub LoadGen()
        ' The base generation runs first so that SetMaxLoadCaseNumber sees its cases, and the
        ' train cases get numbers after them.
        MyBase.LoadGen()

        Dim Train As LoadTrain = Pos.Loads.GetComponent(Of LoadTrain)

        Me.FEM.SetMaxLoadCaseNumber()
        ' The new cases are numbered maxLF+1 through maxLF+6. CombiGen finds them again as maxLF-5
        ' through maxLF.
        Dim loadcaseIndex As Integer = Me.FEM.maxLF + 1

        Dim geo As Case2SlabGeometrie = Pos.Geometry.GetComponent(Of Case2SlabGeometrie)()
        ' Width is the X distance from node 1 to node nKy*(nKx-1)+1. For example, with nKx=4 and
        ' nKy=3 that is node 10.
        Dim width As Double = Me.FEM.Knoten(Me.FEM.nKy * (Me.FEM.nKx - 1) + 1).X - Me.FEM.Knoten(1).X
        FemModeling.SetFreeLineLoad(loadcaseIndex, "X", Me.FEM.Knoten(1).X, Train.a(Linear.m), Train.l(Linear.m), Train.q(Lineload.kN_m), False, _aliaPrefix, _loadgroup)
        ' The start is chosen so the load of length l is centred. For example, with width 10 and l
        ' 3, the load starts at 3.5. The next call starts at 7, so the load ends flush with the
        ' far edge.
        FemModeling.SetFreeLineLoad(loadcaseIndex + 1, "X", (width - Train.l(Linear.m)) / 2, Train.a(Linear.m), Train.l(Linear.m), Train.q(Lineload.kN_m), False, _aliaPrefix, _loadgroup)
        FemModeling.SetFreeLineLoad(loadcaseIndex + 2, "X", width - Train.l(Linear.m), Train.a(Linear.m), Train.l(Linear.m), Train.q(Lineload.kN_m), False, _aliaPrefix, _loadgroup)

        ' Length is the Y distance from node nKy*(nKx-1)+1 to the last node nK.
        Dim length As Double = Me.FEM.Knoten(Me.FEM.nK).Y - Me.FEM.Knoten(Me.FEM.nKy * (Me.FEM.nKx - 1) + 1).Y
        ' All three Y-direction loads sit at X = width - a. They start at that node's Y, at the
        ' centred position, and at length - l.
        FemModeling.SetFreeLineLoad(loadcaseIndex + 3, "Y", width - Train.a(Linear.m), Me.FEM.Knoten(Me.FEM.nKy * (Me.FEM.nKx - 1) + 1).Y, Train.l(Linear.m), Train.q(Lineload.kN_m), False, _aliaPrefix, _loadgroup)
        FemModeling.SetFreeLineLoad(loadcaseIndex + 4, "Y", width - Train.a(Linear.m), (length - Train.l(Linear.m)) / 2, Train.l(Linear.m), Train.q(Lineload.kN_m), False, _aliaPrefix, _loadgroup)
        FemModeling.SetFreeLineLoad(loadcaseIndex + 5, "Y", width - Train.a(Linear.m), length - Train.l(Linear.m), Train.l(Linear.m), Train.q(Lineload.kN_m), False, _aliaPrefix, _loadgroup)

    End Sub

    Overrides Sub CombiGen()
        '快捷调用多个分项系数
        Dim psf As PartialSafetyFactor_NL = Pos.Loads.GetComponent(Of PartialSafetyFactor_NL)()
        Dim comb As ILoadCombination
        Dim BearingList As FemBearingList = FemBearingList.GetInstance()

        ' This is the first of the six train cases, if LoadGen has raised maxLF by six before this
        ' runs.
        Dim loadcaseIndex As Integer = Me.FEM.maxLF - 5

        Dim combiformula As String = String.Empty
        ' When maxLF is 9, the cases before the train cases are only L1 to L3, so the label names
        ' them directly.
        If Me.FEM.maxLF = 9 Then
            combiformula = "{0}*L1?{1}*L2?{1}*L3"
        Else
            combiformula = "{0}*L1+{1}*(L2?L3"
            ' The label lists every non-train case from L2 to L(maxLF-6). For example, maxLF=12
            ' adds L4, L5 and L6.
            For i As Integer = 4 To Me.FEM.maxLF - 6
                combiformula += "?L" & i.ToString()
            Next
            combiformula += ")"
        End If


        '承载能力极限状态(CO1)基本组合
        comb = New FentaVan.Calculation.LoadCombination()
        comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, psf.g))
        ' The temporary terms cover cases 2 to maxLF-6 only. The six train cases are left out of
        ' these three combinations.
        For i As Integer = 2 To Me.FEM.maxLF - 6
            comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(i, ELoadCaseType.Temporary, psf.p))
        Next
        ' Factored rules are inserted at fixed positions, and unfactored rules are appended.
        ' Suppose the list starts empty. The rules then end up as: basic, 1.0/p, gg, g/p train,
        ' 1.0/p train at positions 0 to 4, followed by the all-1.0, 1.0*L1 and 1.0 train rules at
        ' positions 5 to 7.
        BearingList.CombinationRules.Insert(0, New LoadCombinationObjectTree(String.Format(combiformula, psf.g.ToString(nf), psf.p.ToString(nf)), comb))

        '承载能力极限状态(CO1)准永久组合
        comb = New FentaVan.Calculation.LoadCombination()
        comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.0))
        For i As Integer = 2 To Me.FEM.maxLF - 6
            comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(i, ELoadCaseType.Temporary, psf.p))
        Next
        BearingList.CombinationRules.Insert(1, New LoadCombinationObjectTree(String.Format(combiformula, 1.0.ToString(nf), psf.p.ToString(nf)), comb))

        '承载能力极限状态(CO1)偶然组合
        comb = New FentaVan.Calculation.LoadCombination()
        comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.0))
        For i As Integer = 2 To Me.FEM.maxLF - 6
            comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(i, ELoadCaseType.Temporary, 1.0))
        Next
        ' The all-1.0 version is appended, so it stays behind the factored rules inserted later at
        ' positions 2 to 4.
        BearingList.CombinationRules.Add(New LoadCombinationObjectTree(String.Format(combiformula, 1.0.ToString(nf), 1.0.ToString(nf)), comb))

        '座浆层单元计算(CO2)
        comb = New FentaVan.Calculation.LoadCombination()
        comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, psf.gg))
        ' Position 2 follows the two rules inserted above. The rule appended just before it stays
        ' at the end.
        BearingList.CombinationRules.Insert(2, New LoadCombinationObjectTree(String.Format("{0}*L1", psf.gg.ToString(nf)), comb))

        '座浆层单元计算(CO2)
        comb = New FentaVan.Calculation.LoadCombination()
        comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.0))
        BearingList.CombinationRules.Add(New LoadCombinationObjectTree(String.Format("{0}*L1", 1.0.ToString(nf)), comb))

        '短期(准永久)组合CO3
        comb = New FentaVan.Calculation.LoadCombination()
        comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, psf.g))
        ' Each of the six train cases is added as a Fatigue term with factor p.
        comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(loadcaseIndex, ELoadCaseType.Fatigue, psf.p))
        comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(loadcaseIndex + 1, ELoadCaseType.Fatigue, psf.p))
        comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(loadcaseIndex + 2, ELoadCaseType.Fatigue, psf.p))
        comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(loadcaseIndex + 3, ELoadCaseType.Fatigue, psf.p))
        comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(loadcaseIndex + 4, ELoadCaseType.Fatigue, psf.p))
        comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(loadcaseIndex + 5, ELoadCaseType.Fatigue, psf.p))
        ' The label names the six train case numbers explicitly. With maxLF=15, these are L10 to
        ' L15.
        BearingList.CombinationRules.Insert(3, New LoadCombinationObjectTree(String.Format("{0}*L1+{1}*(L{2}|L{3}|L{4}|L{5}|L{6}|L{7})", psf.g.ToString(nf), psf.p.ToString(nf), (loadcaseIndex).ToString(), (loadcaseIndex + 1).ToString(), (loadcaseIndex + 2).ToString(), (loadcaseIndex + 3).ToString(), (loadcaseIndex + 4).ToString(), (loadcaseIndex + 5).ToString()), comb))

        comb = New FentaVan.Calculation.LoadCombination()
        comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.0))
        comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(loadcaseIndex, ELoadCaseType.Fatigue, psf.p))
        comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(loadcaseIndex + 1, ELoadCaseType.Fatigue, psf.p))
        comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(loadcaseIndex + 2, ELoadCaseType.Fatigue, psf.p))
        comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(loadcaseIndex + 3, ELoadCaseType.Fatigue, psf.p))
        comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(loadcaseIndex + 4, ELoadCaseType.Fatigue, psf.p))
        comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(loadcaseIndex + 5, ELoadCaseType.Fatigue, psf.p))
        ' Inserted at position 4, this rule lands directly after the g/p train rule, ahead of
        ' everything that was appended.
        BearingList.CombinationRules.Insert(4, New LoadCombinationObjectTree(String.Format("{0}*L1+{1}*(L{2}|L{3}|L{4}|L{5}|L{6}|L{7})", 1.0.ToString(nf), psf.p.ToString(nf), (loadcaseIndex).ToString(), (loadcaseIndex + 1).ToString(), (loadcaseIndex + 2).ToString(), (loadcaseIndex + 3).ToString(), (loadcaseIndex + 4).ToString(), (loadcaseIndex + 5).ToString()), comb))

        'From组合CO5
        comb = New FentaVan.Calculation.LoadCombination()
        comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.0))
        comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(loadcaseIndex, ELoadCaseType.Fatigue, 1.0))
        comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(loadcaseIndex + 1, ELoadCaseType.Fatigue, 1.0))
        comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(loadcaseIndex + 2, ELoadCaseType.Fatigue, 1.0))
        comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(loadcaseIndex + 3, ELoadCaseType.Fatigue, 1.0))
        comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(loadcaseIndex + 4, ELoadCaseType.Fatigue, 1.0))
        comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(loadcaseIndex + 5, ELoadCaseType.Fatigue, 1.0))
        ' This is the unfactored train rule. It is appended last, after the other two unfactored
        ' rules.
        BearingList.CombinationRules.Add(New LoadCombinationObjectTree(String.Format("{0}*L1+{1}*(L{2}|L{3}|L{4}|L{5}|L{6}|L{7})", 1.0.ToString(nf), 1.0.ToString(nf), (loadcaseIndex).ToString(), (loadcaseIndex + 1).ToString(), (loadcaseIndex + 2).ToString(), (loadcaseIndex + 3).ToString(), (loadcaseIndex + 4).ToString(), (loadcaseIndex + 5).ToString()), comb))

        Dim CouplingGroup As List(Of Integer)
        Dim CoupledNodeGroup As List(Of Integer)
        CouplingGroup = New List(Of Integer)
        CoupledNodeGroup = New List(Of Integer)
        ' The first group holds rule positions 0 to 4, and the second holds 5 to 7. If the list
        ' started empty, these are exactly the five inserted factored rules and the three appended
        ' unfactored ones.
        For LC As Integer = 0 To 4
            CouplingGroup.Add(LC)
            If LC < 3 Then
                CoupledNodeGroup.Add(LC + 5)
            End If
        Next
        BearingList.CombinationGroups.Add(CouplingGroup)
        BearingList.CombinationGroups.Add(CoupledNodeGroup)
    End Sub

End Class
