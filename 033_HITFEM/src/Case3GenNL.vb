' Adds three load train cases to the inherited Case3 model and builds the load combination rules
' that use them. LoadGen runs the base generation, then places the train along X at the start, the
' middle and the end of the slab width as three new consecutive load cases. CombiGen assumes those
' three cases are the three highest load case numbers (maxLF - 2 to maxLF) and treats cases 2 to
' maxLF - 3 as ordinary live loads. Its rules and two index groups go into the list returned by
' FemBearingList.GetInstance, so LoadGen has to run before CombiGen.
Imports FentaVan.Calculation
Imports SellaVia.Calculation
Imports SellaVia.FEM
Imports SellaVia.Measurement
Imports HIT.Project

<FemGenerationAttribute(1, "Case3", "NL")> _
Public Class Case3GenNL
    Inherits Case3GenDIN

    Public Sub New(ByVal serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    ''' <summary>
    ''' The train cases are appended after every case the base class creates, so MyBase.LoadGen has
    ''' to come first.
    ''' </summary>
    Public Overrides Sub LoadGen()
        MyBase.LoadGen()
        Dim lcs2 = CType(Pos.Loads.GetComponent(Of LoadsCase2To3), LoadsCase2To3)

        Dim LT = CType(Pos.Loads.GetComponent(Of LoadTrain), LoadTrain)

        ' Refreshing maxLF before reading it makes i the first unused load case number, so the
        ' train cases do not overwrite existing ones.
        Me.FEM.SetMaxLoadCaseNumber()
        Dim i As Integer = Me.FEM.maxLF + 1

        Dim geo = CType(Pos.Geometry.GetComponent(Of Case2SlabGeometrie), Case2SlabGeometrie)

        ' Node nKy*(nKx-1)+1 is taken as the first node of the last column of nKy nodes, so w is
        ' the X extent of the mesh.
        Dim w As Double = Me.FEM.Knoten(Me.FEM.nKy * (Me.FEM.nKx - 1) + 1).X - Me.FEM.Knoten(1).X

        ' The three starts are 0, (w - l)/2 and w - l, which puts the train at one end, centred,
        ' and at the other end; with w = 10 and l = 4 they are 0, 3 and 6.
        FemModeling.SetFreeLineLoad(i, "X", 0, LT.a(Linear.m), LT.l(Linear.m), LT.q(Lineload.kN_m), False, "Lastzug", "LT")
        FemModeling.SetFreeLineLoad(i + 1, "X", (w - LT.l(Linear.m)) / 2, LT.a(Linear.m), LT.l(Linear.m), LT.q(Lineload.kN_m), False, "Lastzug", "LT")
        FemModeling.SetFreeLineLoad(i + 2, "X", w - LT.l(Linear.m), LT.a(Linear.m), LT.l(Linear.m), LT.q(Lineload.kN_m), False, "Lastzug", "LT")

    End Sub

#Region "Lastkombinationen"
    ''' <summary>
    ''' Relies on maxLF still counting the three train cases from LoadGen: live loads are 2 to maxLF
    ''' - 3 and the train positions are n to n + 2.
    ''' </summary>
    Public Overrides Sub CombiGen()
        Dim NL = CType(Pos.Loads.GetComponent(Of PartialSafetyFactor_NL), PartialSafetyFactor_NL)
        Dim lcs2 = CType(Pos.Loads.GetComponent(Of LoadsCase2To3), LoadsCase2To3)

        Dim fb As FemBearingList = FemBearingList.GetInstance
        Dim n = Me.FEM.maxLF - 2
        ' With maxLF = 8 the label becomes "{0}*L1+{1}*(L2?L3?L4?L5)". If maxLF - 3 is below 3 the
        ' loop adds nothing and only L2 appears.
        Dim Temp As String = "{0}*L1+{1}*(L2"
        For i As Integer = 3 To Me.FEM.maxLF - 3
            Temp &= "?L" & i.ToString
        Next
        Temp &= ")"

        Dim Kombi As FentaVan.Calculation.ILoadCombination
        Dim G As List(Of Integer)
        Dim P As List(Of Integer)

        'Basis USY Kombinaiton
        Kombi = New FentaVan.Calculation.LoadCombination
        Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Constant, NL.g))
        For i As Integer = 2 To Me.FEM.maxLF - 3
            Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.Live, NL.p))
        Next
        ' Insert at fixed positions puts these rules ahead of any rules already in the list. The
        ' Add calls append at the end, so later inserts move those entries back.
        fb.CombinationRules.Insert(0, New LoadCombinationObjectTree(String.Format(Temp, NL.g.ToString(nf), NL.p.ToString(nf)), Kombi))

        'wenn die Verkehrslast günstig wirkt, sind beide zusammen abzulagern
        Kombi = New FentaVan.Calculation.LoadCombination
        Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Constant, 1))
        For i As Integer = 2 To Me.FEM.maxLF - 3
            Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.Live, 1.0))
        Next
        ' If the list was empty on entry, this rule ends at position 6 once the six inserts have
        ' run.
        fb.CombinationRules.Add(New LoadCombinationObjectTree(String.Format(Temp, 1.0.ToString(nf), 1.0.ToString(nf)), Kombi))

        'Obere Start Position (größte Ausraichung nach oben)
        Kombi = New FentaVan.Calculation.LoadCombination
        Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Constant, 1))
        For i As Integer = 2 To Me.FEM.maxLF - 3
            Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.Live, NL.p))
        Next
        fb.CombinationRules.Insert(1, New LoadCombinationObjectTree(String.Format(Temp, 1.0.ToString(nf), NL.p.ToString(nf)), Kombi))

        'Gewölbefehler bestimmung, Laplage ([-1 0 1],[-1 0],[0 1],....)
        'mit maximaler Ausrichtung dann nur 2 Lasten
        Kombi = New FentaVan.Calculation.LoadCombination
        Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Constant, NL.gg))
        ' Holds only the permanent case L1, scaled by gg, and no live or train terms.
        fb.CombinationRules.Insert(2, New LoadCombinationObjectTree(String.Format("{0}*L1", NL.gg.ToString(nf)), Kombi))

        'Verwindungsfall, Kippsicherheit ([0])
        Kombi = New FentaVan.Calculation.LoadCombination
        Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Constant, 1.0))
        fb.CombinationRules.Insert(3, New LoadCombinationObjectTree(String.Format("{0}*L1", 1.0.ToString(nf)), Kombi))

        'Auftriebsfall nach DIN 1055-2
        Kombi = New FentaVan.Calculation.LoadCombination
        Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Constant, NL.g))
        ' The train positions use LiveTwo and are joined with "|" in the label. The plain live
        ' cases use Live and "?".
        Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(n, FentaVan.Calculation.ELoadCaseType.LiveTwo, NL.p))
        Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(n + 1, FentaVan.Calculation.ELoadCaseType.LiveTwo, NL.p))
        Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(n + 2, FentaVan.Calculation.ELoadCaseType.LiveTwo, NL.p))
        fb.CombinationRules.Insert(4, New LoadCombinationObjectTree(String.Format("{0}*L1+{1}*(L{2}|L{3}|L{4})", NL.g.ToString(nf), NL.p.ToString(nf), n.ToString(), (n + 1).ToString(), (n + 2).ToString()), Kombi))

        'Auftriebsfall nach DIN 1055-2, wenn Aufriebslast günstig wirken, dann ist immer der Verkehr zu berücksichtigen
        Kombi = New FentaVan.Calculation.LoadCombination
        Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Constant, 1))
        Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(n, FentaVan.Calculation.ELoadCaseType.LiveTwo, 1))
        Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(n + 1, FentaVan.Calculation.ELoadCaseType.LiveTwo, 1))
        Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(n + 2, FentaVan.Calculation.ELoadCaseType.LiveTwo, 1))
        ' If the list was empty on entry, this appended rule ends at position 7.
        fb.CombinationRules.Add(New LoadCombinationObjectTree(String.Format("{0}*L1+{1}*(L{2}|L{3}|L{4})", 1.0.ToString(nf), 1.0.ToString(nf), n.ToString(), (n + 1).ToString(), (n + 2).ToString()), Kombi))

        'Auftriebsfall nach DIN 1055-2, wenn Aufriebslast ungünstig wirkt
        Kombi = New FentaVan.Calculation.LoadCombination
        Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Constant, 1))
        Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(n, FentaVan.Calculation.ELoadCaseType.LiveTwo, NL.p))
        Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(n + 1, FentaVan.Calculation.ELoadCaseType.LiveTwo, NL.p))
        Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(n + 2, FentaVan.Calculation.ELoadCaseType.LiveTwo, NL.p))
        fb.CombinationRules.Insert(5, New LoadCombinationObjectTree(String.Format("{0}*L1+{1}*(L{2}|L{3}|L{4})", 1.0.ToString(nf), NL.p.ToString(nf), n.ToString(), (n + 1).ToString(), (n + 2).ToString()), Kombi))


        ' G holds the six inserted rules at positions 0 to 5. With an empty list on entry, P (6,
        ' 3, 7) picks the two appended unfactored rules and the 1.0*L1 rule. Rules that were
        ' already present would sit between them and shift 6 and 7.
        G = New List(Of Integer)
        P = New List(Of Integer)
        For i As Integer = 0 To 5
            G.Add(i)
        Next

        P.Add(6)
        P.Add(3)
        P.Add(7)

        fb.CombinationGroups.Add(G)
        fb.CombinationGroups.Add(P)
    End Sub

#End Region

End Class
