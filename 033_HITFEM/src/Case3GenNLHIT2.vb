' Adds nine load train cases to the inherited Case3 model and builds combination rules that use
' either the ordinary live loads or the train positions. LoadGen runs the base generation, then
' places the train at three positions along each of three lines: a Y line at distance a from the
' first edge, an X line at distance a, and a Y line at distance a from the far X edge. CombiGen
' assumes those nine cases are the highest load case numbers (maxLF - 8 to maxLF) and treats 2 to
' maxLF - 9 as ordinary live loads. It appends eleven rules and two index groups to the list
' returned by FemBearingList.GetInstance, so LoadGen has to run before CombiGen.
Imports FentaVan.Calculation
Imports SellaVia.Calculation
Imports SellaVia.FEM
Imports SellaVia.Measurement
Imports HIT.Project

<FemGenerationAttribute(1, "Case3", "NL HIT2")> _
Public Class Case3GenNLHIT2
    Inherits Case3GenDIN

    Public Sub New(ByVal serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    ''' <summary>
    ''' Calling the base first lets the nine train cases follow every case the base generation
    ''' creates.
    ''' </summary>
    Public Overrides Sub LoadGen()
        MyBase.LoadGen()

        Dim LT = CType(Pos.Loads.GetComponent(Of LoadTrain), LoadTrain)

        ' maxLF is refreshed so that i, i + 1, ... i + 8 are new consecutive load case numbers
        ' after the last existing one.
        Me.FEM.SetMaxLoadCaseNumber()
        Dim i As Integer = Me.FEM.maxLF + 1

        Dim geo = CType(Pos.Geometry.GetComponent(Of Case2SlabGeometrie), Case2SlabGeometrie)

        ' Node nKy is taken as the last node of the first column, so w is the Y extent of the
        ' mesh.
        Dim w As Double = Me.FEM.Knoten(Me.FEM.nKy).Y - Me.FEM.Knoten(1).Y


        ' For Y loads the varying start goes into the fourth argument and a into the third. The
        ' starts w - l, (w - l)/2 and 0 run from one end to the other; with w = 12 and l = 4 they
        ' are 8, 4 and 0.
        FemModeling.SetFreeLineLoad(i, "Y", LT.a(Linear.m), w - LT.l(Linear.m), LT.l(Linear.m), LT.q(Lineload.kN_m), False, "Lastzug", "LT")
        FemModeling.SetFreeLineLoad(i + 1, "Y", LT.a(Linear.m), (w - LT.l(Linear.m)) / 2, LT.l(Linear.m), LT.q(Lineload.kN_m), False, "Lastzug", "LT")
        FemModeling.SetFreeLineLoad(i + 2, "Y", LT.a(Linear.m), 0, LT.l(Linear.m), LT.q(Lineload.kN_m), False, "Lastzug", "LT")

        ' Node nK - nKy + 1 is taken as the first node of the last column of nKy nodes, so w2 is
        ' the X extent of the mesh.
        Dim w2 As Double = Me.FEM.Knoten(Me.FEM.nK - Me.FEM.nKy + 1).X - Me.FEM.Knoten(1).X

        ' For X loads the roles swap: the varying start 0, (w2 - l)/2 or w2 - l is the third
        ' argument and a is the fourth.
        FemModeling.SetFreeLineLoad(i + 3, "X", 0, LT.a(Linear.m), LT.l(Linear.m), LT.q(Lineload.kN_m), False, "Lastzug", "LT")
        FemModeling.SetFreeLineLoad(i + 4, "X", (w2 - LT.l(Linear.m)) / 2, LT.a(Linear.m), LT.l(Linear.m), LT.q(Lineload.kN_m), False, "Lastzug", "LT")
        FemModeling.SetFreeLineLoad(i + 5, "X", w2 - LT.l(Linear.m), LT.a(Linear.m), LT.l(Linear.m), LT.q(Lineload.kN_m), False, "Lastzug", "LT")
        ' This repeats the first three Y positions at w2 - a, a from the far X edge, in ascending
        ' order 0, middle, end.
        FemModeling.SetFreeLineLoad(i + 6, "Y", w2 - LT.a(Linear.m), 0, LT.l(Linear.m), LT.q(Lineload.kN_m), False, "Lastzug", "LT")
        FemModeling.SetFreeLineLoad(i + 7, "Y", w2 - LT.a(Linear.m), (w - LT.l(Linear.m)) / 2, LT.l(Linear.m), LT.q(Lineload.kN_m), False, "Lastzug", "LT")
        FemModeling.SetFreeLineLoad(i + 8, "Y", w2 - LT.a(Linear.m), w - LT.l(Linear.m), LT.l(Linear.m), LT.q(Lineload.kN_m), False, "Lastzug", "LT")

    End Sub

#Region "Lastkombinationen"
    ''' <summary>
    ''' Every rule is appended with Add, in a fixed order. Relies on maxLF still counting the nine
    ''' train cases from LoadGen.
    ''' </summary>
    Public Overrides Sub CombiGen()
        Dim NL = CType(Pos.Loads.GetComponent(Of PartialSafetyFactor_NLHIT2), PartialSafetyFactor_NLHIT2)
        Dim lcs2 = CType(Pos.Loads.GetComponent(Of LoadsCase2To3), LoadsCase2To3)

        Dim fb As FemBearingList = FemBearingList.GetInstance

        'Höchstens eine Verkehrslast kombinieren
        Dim Temp As String = "{0}*L1+{1}*(L2"
        ' With maxLF = 12 the live cases are L2 and L3, giving "{0}*L1+{1}*(L2?L3)". If maxLF - 9
        ' is below 3 only L2 appears.
        For i As Integer = 3 To Me.FEM.maxLF - 9
            Temp &= "?L" & i.ToString
        Next
        Temp &= ")"

        Dim Kombi As FentaVan.Calculation.ILoadCombination
        Dim G As List(Of Integer)
        Dim P As List(Of Integer)

        'Basis USY Kombinaiton
        Kombi = New FentaVan.Calculation.LoadCombination
        Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Constant, NL.g))
        For i As Integer = 2 To Me.FEM.maxLF - 9
            Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.Live, NL.p))
        Next
        fb.CombinationRules.Add(New LoadCombinationObjectTree(String.Format(Temp, NL.g.ToString(nf), NL.p.ToString(nf)), Kombi))

        'wenn die Verkehrslast günstig wirkt, sind auch beide zusammen abzulagern
        Kombi = New FentaVan.Calculation.LoadCombination
        Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Constant, NL.gg))
        For i As Integer = 2 To Me.FEM.maxLF - 9
            ' The factor applied is the product p*Psi, and the label shows it as "p*Psi" inside
            ' the {1} slot.
            Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.Live, NL.p * NL.Psi))
        Next
        fb.CombinationRules.Add(New LoadCombinationObjectTree(String.Format(Temp, NL.gg.ToString(nf), String.Format("{0}*{1}", NL.p.ToString(nf), NL.Psi.ToString(nf))), Kombi))

        'Untere Start Position (größte Ausraichung nach oben)
        Kombi = New FentaVan.Calculation.LoadCombination
        Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Constant, 0.9))
        For i As Integer = 2 To Me.FEM.maxLF - 9
            Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.Live, NL.p))
        Next
        fb.CombinationRules.Add(New LoadCombinationObjectTree(String.Format(Temp, 0.9.ToString(nf), NL.p.ToString(nf)), Kombi))

        Dim C As String
        'Mit 1 Zug
        Kombi = New FentaVan.Calculation.LoadCombination
        Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Constant, NL.g))
        ' Nine LiveTwo terms, one per train position written by LoadGen.
        For i As Integer = Me.FEM.maxLF - 8 To Me.FEM.maxLF
            Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.LiveTwo, NL.p))
        Next
        ' The train label is built separately from Temp and uses "|" separators; with maxLF = 12
        ' it reads "g*L1+p*(L4|L5|...|L12)" with the factors filled in.
        C = String.Format("{0}*L1+{1}*(L{2}", NL.g.ToString(nf), NL.p.ToString(nf), Me.FEM.maxLF - 8)
        For i As Integer = Me.FEM.maxLF - 7 To Me.FEM.maxLF
            C &= String.Format("|L{0}", i)
        Next
        C &= ")"

        fb.CombinationRules.Add(New LoadCombinationObjectTree(C, Kombi))

        'wenn die Verkehrslast günstig wirkt, sind auch beide zusammen abzulagern

        Kombi = New FentaVan.Calculation.LoadCombination
        Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Constant, NL.gg))
        For i As Integer = Me.FEM.maxLF - 8 To Me.FEM.maxLF
            Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.LiveTwo, NL.p * NL.Psi))
        Next
        C = String.Format("{0}*L1+{1}*(L{2}", NL.gg.ToString(nf), String.Format("{0}*{1}", NL.p.ToString(nf), NL.Psi.ToString(nf)), Me.FEM.maxLF - 8)
        For i As Integer = Me.FEM.maxLF - 7 To Me.FEM.maxLF
            C &= String.Format("|L{0}", i)
        Next
        C &= ")"

        fb.CombinationRules.Add(New LoadCombinationObjectTree(C, Kombi))

        'Untere Start Position (größte Ausraichung nach oben)

        Kombi = New FentaVan.Calculation.LoadCombination
        Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Constant, 0.9))
        For i As Integer = Me.FEM.maxLF - 8 To Me.FEM.maxLF
            Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.LiveTwo, NL.p))
        Next
        C = String.Format("{0}*L1+{1}*(L{2}", 0.9.ToString(nf), NL.p.ToString(nf), Me.FEM.maxLF - 8)
        For i As Integer = Me.FEM.maxLF - 7 To Me.FEM.maxLF
            C &= String.Format("|L{0}", i)
        Next
        C &= ")"
        fb.CombinationRules.Add(New LoadCombinationObjectTree(C, Kombi))

        'Gewölbefehler bestimmung, Laplage ([-1 0 1],[-1 0],[0 1],....)
        'mit maximaler Ausrichtung dann nur 2 Lasten
        Kombi = New FentaVan.Calculation.LoadCombination
        ' This is the only rule that scales the live cases by mf; its label shows the factor as
        ' 1.0*mf.
        Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Constant, 1))

        For i As Integer = 2 To Me.FEM.maxLF - 9
            Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.Live, NL.mf))
        Next
        fb.CombinationRules.Add(New LoadCombinationObjectTree(String.Format(Temp, 1.0.ToString(nf), String.Format("{0}*{1}", 1.0.ToString(nf), NL.mf.ToString(nf))), Kombi))

        'Verwindungsfall, Kippsicherheit ([0])
        Kombi = New FentaVan.Calculation.LoadCombination
        Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Constant, 1))
        For i As Integer = 2 To Me.FEM.maxLF - 9
            Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.Live, 1))
        Next

        ' This rule and the next one differ only in the Psi factor on the live cases. Both leave
        ' L1 unfactored.
        fb.CombinationRules.Add(New LoadCombinationObjectTree(String.Format(Temp, 1.0.ToString(nf), 1.0.ToString(nf)), Kombi))

        'Verwindungsfall, Kippsicherheit ([0])
        Kombi = New FentaVan.Calculation.LoadCombination
        Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Constant, 1))
        For i As Integer = 2 To Me.FEM.maxLF - 9
            Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.Live, 1 * NL.Psi))
        Next

        fb.CombinationRules.Add(New LoadCombinationObjectTree(String.Format(Temp, 1.0.ToString(nf), String.Format("{0}*{1}", 1.0.ToString(nf), NL.Psi.ToString(nf))), Kombi))

        'Auftriebsfall nach DIN 1055-2

        Kombi = New FentaVan.Calculation.LoadCombination
        ' Unfactored permanent load plus the unfactored train positions; the next rule applies Psi
        ' to the train terms.
        Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Constant, 1))
        For i As Integer = Me.FEM.maxLF - 8 To Me.FEM.maxLF
            Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.LiveTwo, 1.0))
        Next
        C = String.Format("{0}*L1+{1}*(L{2}", 1.0.ToString(nf), 1.0.ToString(nf), Me.FEM.maxLF - 8)
        For i As Integer = Me.FEM.maxLF - 7 To Me.FEM.maxLF
            C &= String.Format("|L{0}", i)
        Next
        C &= ")"
        fb.CombinationRules.Add(New LoadCombinationObjectTree(C, Kombi))


        Kombi = New FentaVan.Calculation.LoadCombination
        Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Constant, 1))
        For i As Integer = Me.FEM.maxLF - 8 To Me.FEM.maxLF
            Kombi.SubLoadCaseTerms.Add(Kombi.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.LiveTwo, 1 * NL.Psi))
        Next
        C = String.Format("{0}*L1+{1}*(L{2}", 1.0.ToString(nf), String.Format("{0}*{1}", 1.0.ToString(nf), NL.Psi.ToString(nf)), Me.FEM.maxLF - 8)
        For i As Integer = Me.FEM.maxLF - 7 To Me.FEM.maxLF
            C &= String.Format("|L{0}", i)
        Next
        C &= ")"
        fb.CombinationRules.Add(New LoadCombinationObjectTree(C, Kombi))

        ' If the list was empty on entry, positions 0 to 6 hold the six factored rules and the mf
        ' rule. Positions 7 to 10 hold the four rules with unit permanent factor and live or train
        ' factors of 1 or Psi.
        G = New List(Of Integer)
        P = New List(Of Integer)

        For i As Integer = 0 To 6
            G.Add(i)
        Next
        ' Rules that were already in the list would put these eleven after them, and the fixed
        ' numbers 0 to 10 would then point at the older rules.
        For i As Integer = 7 To 10
            P.Add(i)
        Next

        fb.CombinationGroups.Add(G)
        fb.CombinationGroups.Add(P)

    End Sub

#End Region

End Class
