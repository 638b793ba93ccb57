' Adds snow and load-train loading to the Case5GenDIN generator and builds the load-combination
' rules for the resulting cases. LoadGen lets the base class create its cases first. It then
' numbers three new cases right after the highest existing number: a snow area load, a load-train
' line along X and a load-train line along Y. CombiGen depends on that order. It picks a layout by
' isPolygonLoad, partial area loading, whether Loads.mR is non-zero and the exact FEM.maxlf, and
' appends four rules to the shared FemBearingList. Each rule pairs a list of factored case terms
' with a formula text that repeats the same factors.
Imports HIT.FEM
Imports System.Math
Imports FentaVan.Calculation
Imports FentaVan.Extensions
Imports SellaVia
Imports SellaVia.Calculation
Imports SellaVia.ExtensionMethods
Imports SellaVia.FEM
Imports SellaVia.Math
Imports SellaVia.Measurement
Imports HIT.Project
Namespace Global.HIT.FEM
''' <summary>
'''  Generierung für Schneelast EC
''' </summary>
<FemGeneration(1, "Case5","SWE, SWE HIT2")>
Public Class Case5GenSWE
    Inherits Case5GenDIN
#Region "Constructor"
    ''' <summary>
    ''' Passes the service container straight to Case5GenDIN. The class declares no fields, so Pos,
    ''' FEM, Loads, nf and isPolygonLoad are all declared outside it, and every value read below
    ''' comes from there.
    ''' </summary>
    Sub New(ByVal serviceContainer As System.IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub
#End Region

    ''' <summary>
    ''' Extends the base load generation rather than replacing it. MyBase.LoadGen runs first, and
    ''' only then are the snow and load-train cases appended. The new numbers are derived from
    ''' FEM.maxlf, so the base cases must exist before it is read. With base cases 1 to 4, i becomes
    ''' 5 and the new cases are 5 (snow area load), 6 (line along X) and 7 (line along Y).
    ''' </summary>
    Public Overrides Sub LoadGen()
        'Eigenlast 
        MyBase.LoadGen()
        'Schneelast
        '---------------------------------------
        'Schneelast
        Dim snow As SnowLoad = Me.Pos.Loads.GetComponent(Of SnowLoad)
        'Set load case number
        Dim i As Integer
        'Set load case number
        Dim loadTrain As LoadTrain = Me.Pos.Loads.GetComponent(Of LoadTrain)
        ' maxlf is read on the next line. This call therefore sits after MyBase.LoadGen and before
        ' any new case is added, so the new numbers start above whatever value it sets here.
        FEM.SetMaxLoadCaseNumber()
        ' i is the first free case number. The snow load takes i and the two line loads take i + 1
        ' and i + 2. That puts snow third from last and the two load-train lines last, which are
        ' the positions every combination layout in CombiGen writes as fixed numbers.
        i = FEM.maxlf + 1
        ' Case i is a surface load of MueSnow times snow.s0 read in kN/m². For MueSnow = 0.8 and
        ' s0 = 1.25 kN/m², the value passed is 1.0 kN/m², with Schneelast as the text argument.
        SetLAreaLoad(i, DirectCast(Me.Pos.Loads.GetComponent(Of PartialSafetyFactor_SWE)(), PartialSafetyFactor_SWE).MueSnow * snow.s0(Distributedload.kN_m2), "Schneelast")
        '-----------------------------------
        'Lasten in Y-Richtung
        'Lasten Volk in Y- Richtung
        Dim geometrie As Case2SlabGeometrie = Me.Pos.Geometry.GetComponent(Of Case2SlabGeometrie)
        ' Node nK - nKy + 1 is the reference node for the far end of the X span. For example, with
        ' nK = 30 and nKy = 5 it is node 26, and lengthST is X(26) - X(1). Knoten is indexed from
        ' 1 to nK here, so node 1 is the first node and node nK the last.
        Dim lengthST As Double = Me.FEM.Knoten(Me.FEM.nK - Me.FEM.nKy + 1).X - Me.FEM.Knoten(1).X
        ' Case i + 1 is the load-train line along X. The arguments in order are X of node 1,
        ' loadTrain.a in m, the span lengthST, loadTrain.q in kN/m, False, and the texts Lastzug
        ' and LT, which the Y line shares. With X(1) = 0, a = 0.5 m, lengthST = 6 m and q = 10
        ' kN/m, these are 0, 0.5, 6 and 10.
        SetFreeLineLoad(i + 1, "X", Me.FEM.Knoten(1).X, loadTrain.a(Linear.m), lengthST, loadTrain.q(Lineload.kN_m), False, "Lastzug", "LT")
        Dim slabarea As Case2SlabGeometrie = Me.Pos.Geometry.GetComponent(Of Case2SlabGeometrie)()
        ' Y difference between node nK and the reference node nK - nKy + 1. For nK = 30 and nKy =
        ' 5, this is Y(30) - Y(26), for example 4.0 - 0.0 = 4.0 m. Both indices stay within 1 to
        ' nK only while 1 <= nKy <= nK.
        Dim lengthST2 As Double = Me.FEM.Knoten(Me.FEM.nK).Y - Me.FEM.Knoten(Me.FEM.nK - Me.FEM.nKy + 1).Y
        ' Case i + 2 is the load-train line along Y. Its first coordinate is lengthST - a, counted
        ' from X(1) because lengthST is a difference. With lengthST = 6 m and a = 0.5 m it is 5.5
        ' m, which is an absolute X only when X(1) = 0. Y of the reference node, lengthST2 and the
        ' same q follow.
        SetFreeLineLoad(i + 2, "Y", lengthST - loadTrain.a(Linear.m), Me.FEM.Knoten(Me.FEM.nK - Me.FEM.nKy + 1).Y, lengthST2, loadTrain.q(Lineload.kN_m), False, "Lastzug", "LT")

    End Sub

#Region "CombiGen"
    ''' <summary>
    ''' Entry point for combinations. The case numbers in every rule are fixed literals, so they
    ''' only match LoadGen while snow and the two load-train lines are the last three cases. The two
    ''' rule sets differ in the partial-area branch with non-zero Loads.mR: the non-polygon set
    ''' accepts maxlf 8 or 9 and the polygon set accepts 7 or 8. The other branches accept the same
    ''' maxlf values in both sets.
    ''' </summary>
    Public Overrides Sub CombiGen()
        If Not isPolygonLoad Then
            CombiGenNotIsPolygonLoad()
        Else
            CombiGenIsPolygonLoad()
        End If

    End Sub

    ''' <summary>
    ''' Rule set used without a polygon load. Three tests choose a layout: IsPartialAreaLoading on
    ''' the Case5AreaLoadingSectioning component, whether Loads.mR in kNm/m is non-zero, and the
    ''' exact FEM.maxlf. A matching layout appends four rules. Two have snow at sw.Psi and the other
    ''' variable cases at sw.p. Two have snow at sw.p and the others at 0.5. Each pair appears once
    ''' with L1 at sw.g and once at 1.0. Except in the final Else, a maxlf value that is not listed
    ''' appends no rule.
    ''' </summary>
    Private Sub CombiGenNotIsPolygonLoad()
        ' sw and snow are fetched once and shared by every rule in this call. sw.Psi is evaluated
        ' again for each term and each formula text, always with the same snow.s0 argument in
        ' kN/m².
        Dim sw As PartialSafetyFactor_SWE = Me.Pos.Loads.GetComponent(Of PartialSafetyFactor_SWE)()
        Dim snow As SnowLoad = Me.Pos.Loads.GetComponent(Of SnowLoad)
        Dim loadCombi As SellaVia.Calculation.LoadCombination
        ' bList collects the rules. This method only appends to bList.CombinationRules and removes
        ' nothing, so entries already in the list stay ahead of the four new ones.
        Dim bList As FemBearingList = FemBearingList.GetInstance
        ' Declared as the interface and pointed at a fresh FentaVan.Calculation.LoadCombination
        ' before each rule. The same object is handed to LoadCombinationObjectTree together with
        ' the formula text, so both describe one rule.
        Dim iLastGenerator As ILoadCombination

        ' True selects the layouts with extra Live cases between L1 and the snow case. False
        ' selects the smaller layouts further down, which have fewer cases for the same Loads.mR
        ' test.
        If DirectCast(Pos.Loads.GetComponent(Of Case5AreaLoadingSectioning)(), Case5AreaLoadingSectioning).IsPartialAreaLoading Then
            'TEILFLÄCHENBELASTUNG
            If NotEquals0(Loads.mR(LineMoment.kNm_m)) Then
                'GZT exklusive Momentenkompensation
                If Me.FEM.maxlf = 8 Then 'DLT Einwirkung(en)
                    'DLT Einwirkung(en)
                    'Spezielle Kombination für die Momentenkompensation
                    'Einwirkungskombinationen nach Zusammenstellung C1B1 Tabelle 3.1 (DIN EN 1990/NA:2010-12) für Brückenbau, LCG 2

                    'DLS 1 Charakteristisch
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (MX-Konjunktiv)
                    'Lastfälle 5-6 Schnee Konjunktiv
                    ''Nutzlast
                    'Lastfall 7 (HZ-Konjunktiv, freigestellter Teil)

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' The 8-case layout is L1 permanent as General with sw.g, L2 to L5 Live with
                    ' sw.p, L6 the snow case with sw.Psi(snow.s0(Distributedload.kN_m2)), and L7 and L8 the two
                    ' load-train lines as Traffic with sw.p. A new LoadCombination is created for
                    ' every rule so that the terms of one rule never carry into the next.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, sw.g))
                    ' Cases 2 to 5 are the Live cases before snow, each at sw.p in the first two
                    ' rules. The nine-case layout differs only by one more of these, at case 6,
                    ' which shifts snow and the load trains up by one.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, sw.p))
                    ' Snow sits third from last, where LoadGen numbered it. Its factor depends on
                    ' snow.s0 because sw.Psi receives s0 in kN/m². For s0 = 2 kN/m² the term is
                    ' built with sw.Psi(2).
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Live, sw.Psi(snow.s0(Distributedload.kN_m2))))
                    ' Cases 7 and 8 are the two load-train lines from LoadGen. Both are Traffic
                    ' terms with the same factor, matching the single factor written in front of
                    ' (L7|L8) in the text.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(7, ELoadCaseType.Traffic, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(8, ELoadCaseType.Traffic, sw.p))
                    ' The text must state the same factors as the term list. {0} is L1, {1} is
                    ' reused for L2 to L4, {2} is L5, {3} is the snow case L6, and {4} is both
                    ' load trains inside (L7|L8). With sw.g = 1.35, sw.p = 1.5 and sw.Psi(...) =
                    ' 0.6 it reads 1.35*L1?1.5*L2?1.5*L3?1.5*L4?1.5*L5?0.6*L6+1.5*(L7|L8), with
                    ' digits as nf renders them.
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{1}*L3?{1}*L4?{2}*L5?{3}*L6+{4}*(L7|L8)", sw.g.ToString(nf), sw.p.ToString(nf), sw.p.ToString(nf), sw.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf), sw.p.ToString(nf)), iLastGenerator)
                    ' First of the four rules this eight-case layout appends.
                    bList.CombinationRules.Add(loadCombi)

                    'DLS 2 Charakteristisch
                    '------------------------------------------------

                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    ''Nutzlast
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (MX-Konjunktiv)
                    'Lastfälle 5-6 Schnee Konjunktiv
                    'Lastfall 7 (HZ-Konjunktiv, freigestellter Teil)

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' The second rule repeats the first with L1 at a fixed 1.0 instead of sw.g.
                    ' Every other factor is unchanged.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, 1.0))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Live, sw.Psi(snow.s0(Distributedload.kN_m2))))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(7, ELoadCaseType.Traffic, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(8, ELoadCaseType.Traffic, sw.p))
                    ' The literal 1.0 goes through ToString(nf) like every other factor, so the
                    ' whole text uses one number format. Changing the factor of the case-1 term
                    ' means changing this first argument too.
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{1}*L3?{1}*L4?{2}*L5?{3}*L6+{4}*(L7|L8)", 1.0.ToString(nf), sw.p.ToString(nf), sw.p.ToString(nf), sw.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf), sw.p.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)

                    'DLS 3 QPerm
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (MX-Konjunktiv)
                    'Lastfälle 5-6 Schnee Konjunktiv
                    'Lastfall 7-8 Nutzlast Konjunktiv

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Third rule: L1 goes back to sw.g, while the Live cases 2 to 5 and both
                    ' Traffic cases drop to the fixed 0.5.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, sw.g))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, 0.5))
                    ' Here snow is raised to sw.p instead of sw.Psi. This is the reverse of the
                    ' first two rules, where the other variable cases carried sw.p.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(7, ELoadCaseType.Traffic, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(8, ELoadCaseType.Traffic, 0.5))
                    ' Argument order: {1} = 0.5 for L2 to L4, {2} = 0.5 for L5, {3} = sw.p for L6,
                    ' and {4} = 0.5 for (L7|L8). With sw.g = 1.35 and sw.p = 1.5 the text is
                    ' 1.35*L1?0.5*L2?0.5*L3?0.5*L4?0.5*L5?1.5*L6+0.5*(L7|L8).
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{1}*L3?{1}*L4?{2}*L5?{3}*L6+{4}*(L7|L8)", sw.g.ToString(nf), 0.5.ToString(nf), 0.5.ToString(nf), sw.p.ToString(nf), 0.5.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)

                    'DLS 4 Infrequent
                    '------------------------------------------------

                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    ''Nutzlast
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (MX-Konjunktiv)
                    'Lastfälle 5-6 Schnee Konjunktiv
                    'Lastfall 7-8 Nutzlast Konjunktiv

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Fourth rule: the third rule's factors with L1 at 1.0. Together the four
                    ' rules cover both L1 factors for both sets of variable factors.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, 1.0))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(7, ELoadCaseType.Traffic, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(8, ELoadCaseType.Traffic, 0.5))
                    ' With sw.p = 1.5 this becomes
                    ' 1.0*L1?0.5*L2?0.5*L3?0.5*L4?0.5*L5?1.5*L6+0.5*(L7|L8), with digits as nf
                    ' renders them.
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{1}*L3?{1}*L4?{2}*L5?{3}*L6+{4}*(L7|L8)", 1.0.ToString(nf), 0.5.ToString(nf), 0.5.ToString(nf), sw.p.ToString(nf), 0.5.ToString(nf)), iLastGenerator)
                    ' After this Add the eight-case layout has appended its four rules. The ElseIf
                    ' below is not reached in the same call.
                    bList.CombinationRules.Add(loadCombi)

                ElseIf Me.FEM.maxlf = 9 Then 'DLT Einwirkung(en)
                    'DLT Einwirkung(en)
                    'Spezielle Kombination für die Momentenkompensation
                    'Einwirkungskombinationen nach Zusammenstellung C1B1 Tabelle 3.1 (DIN EN 1990/NA:2010-12) für Brückenbau, LCG 2

                    'DLS 1 Charakteristisch
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (MX-Konjunktiv)
                    'Lastfälle 5-6-7 Schnee Konjunktiv
                    ''Nutzlast
                    'Lastfall 8-9 (HZ-Konjunktiv, freigestellter Teil)

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 1 of nine: L1 at sw.g and the five Live cases 2 to 6 at sw.p.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, sw.g))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Live, sw.p))
                    ' Snow is at case 7, third from last, with the s0-dependent factor sw.Psi.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(7, ELoadCaseType.Live, sw.Psi(snow.s0(Distributedload.kN_m2))))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(8, ELoadCaseType.Traffic, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(9, ELoadCaseType.Traffic, sw.p))
                    ' {2} appears twice, for L5 and L6, both sw.p. {3} is the snow factor for L7
                    ' and {4} is the shared factor of (L8|L9). With 1.35, 1.5 and 0.6 the text
                    ' reads 1.35*L1?1.5*L2?1.5*L3?1.5*L4?1.5*L5?1.5*L6?0.6*L7+1.5*(L8|L9).
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{1}*L3?{1}*L4?{2}*L5?{2}*L6?{3}*L7+{4}*(L8|L9)", sw.g.ToString(nf), sw.p.ToString(nf), sw.p.ToString(nf), sw.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf), sw.p.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)

                    'DLS 2 Charakteristisch
                    '------------------------------------------------

                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    ''Nutzlast
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (MX-Konjunktiv)
                    'Lastfälle 5-6-7 Schnee Konjunktiv
                    'Lastfall 8-9 (HZ-Konjunktiv, freigestellter Teil)

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 2 of nine: the terms of rule 1 with case 1 at 1.0.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, 1.0))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(7, ELoadCaseType.Live, sw.Psi(snow.s0(Distributedload.kN_m2))))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(8, ELoadCaseType.Traffic, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(9, ELoadCaseType.Traffic, sw.p))
                    ' Only the first argument changes from rule 1. The placeholder pattern stays
                    ' the same, so L2 to L9 keep the factors of the term list above.
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{1}*L3?{1}*L4?{2}*L5?{2}*L6?{3}*L7+{4}*(L8|L9)", 1.0.ToString(nf), sw.p.ToString(nf), sw.p.ToString(nf), sw.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf), sw.p.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)

                    'DLS 3 QPerm
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (MX-Konjunktiv)
                    'Lastfälle 5-6-7 Schnee Konjunktiv
                    'Lastfall 8-9 Nutzlast Konjunktiv

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 3 of nine: L1 at sw.g, and the Live cases 2 to 6 plus both load trains
                    ' at 0.5.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, sw.g))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Live, 0.5))
                    ' Snow at case 7 takes sw.p in rules 3 and 4.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(7, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(8, ELoadCaseType.Traffic, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(9, ELoadCaseType.Traffic, 0.5))
                    ' The arguments map as {1} = 0.5 for L2 to L4, {2} = 0.5 for L5 and L6, {3} =
                    ' sw.p for L7, and {4} = 0.5 for (L8|L9). With sw.g = 1.35 and sw.p = 1.5 that
                    ' is 1.35*L1?0.5*L2?0.5*L3?0.5*L4?0.5*L5?0.5*L6?1.5*L7+0.5*(L8|L9).
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{1}*L3?{1}*L4?{2}*L5?{2}*L6?{3}*L7+{4}*(L8|L9)", sw.g.ToString(nf), 0.5.ToString(nf), 0.5.ToString(nf), sw.p.ToString(nf), 0.5.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)

                    'DLS 4 Infrequent
                    '------------------------------------------------

                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    ''Nutzlast
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (MX-Konjunktiv)
                    'Lastfälle 5-6-7 Schnee Konjunktiv
                    'Lastfall 8-9 Nutzlast Konjunktiv

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 4 of nine: rule 3 with case 1 at 1.0.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, 1.0))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(7, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(8, ELoadCaseType.Traffic, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(9, ELoadCaseType.Traffic, 0.5))
                    ' Same mapping as rule 3, with 1.0 in place of sw.g at {0}.
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{1}*L3?{1}*L4?{2}*L5?{2}*L6?{3}*L7+{4}*(L8|L9)", 1.0.ToString(nf), 0.5.ToString(nf), 0.5.ToString(nf), sw.p.ToString(nf), 0.5.ToString(nf)), iLastGenerator)
                    ' Fourth and last rule of the nine-case layout. The method then leaves the
                    ' partial-area branch.
                    bList.CombinationRules.Add(loadCombi)


                End If
            Else
                ' Partial area loading with Loads.mR equal to zero, which gives smaller layouts of
                ' six or seven cases. With six, only L2 and L3 come before snow at L4, and the
                ' load trains are L5 and L6. A maxlf other than 6 or 7 here appends nothing.
                If Me.FEM.maxlf = 6 Then 'DLT Einwirkung(en)
                    'GZT ohne Momentkompensation
                    'Einwirkungskombinationen nach Zusammenstellung C1B1 Tabelle 3.1 (DIN EN 1990/NA:2010-12) für Brückenbau, LCG 2

                    'DLS 1 Charakteristisch
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (MX-Konjunktiv)
                    'Lastfall 4 (MX-Konjunktiv)
                    'Lastfälle 5-6 Schnee Konjunktiv
                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 1 of six: L1 at sw.g, and L2 and L3 at sw.p.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, sw.g))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, sw.p))
                    ' Snow is case 4 here, third from last of six.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.Psi(snow.s0(Distributedload.kN_m2))))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Traffic, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, sw.p))
                    ' L2 and L3 each have their own placeholder, {1} and {2}, both filled with
                    ' sw.p. {3} is snow at L4 and {4} is the shared factor of (L5|L6). With 1.35,
                    ' 1.5 and 0.6 the text is 1.35*L1?1.5*L2?1.5*L3?0.6*L4+1.5*(L5|L6).
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4+{4}*(L5|L6)", sw.g.ToString(nf), sw.p.ToString(nf), sw.p.ToString(nf), sw.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf), sw.p.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)

                    'DLS 2 Häufig
                    '------------------------------------------------

                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    ''Nutzlast
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (MX-Konjunktiv)
                    'Lastfälle 5-6-7 Schnee Konjunktiv
                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 2 of six: rule 1 with case 1 at 1.0.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, 1.0))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.Psi(snow.s0(Distributedload.kN_m2))))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Traffic, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, sw.p))
                    ' Same placeholders as rule 1. Only {0} is the literal 1.0, so the rest of the
                    ' text matches the term list as before.
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4+{4}*(L5|L6)", 1.0.ToString(nf), sw.p.ToString(nf), sw.p.ToString(nf), sw.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf), sw.p.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)

                    'DLS 3 QPerm
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (MX-Konjunktiv)
                    'Lastfall 5-6 Nutzlast Konjunktiv

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 3 of six: L2, L3 and both load trains drop to 0.5.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, sw.g))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, 0.5))
                    ' Snow at case 4 takes sw.p, the factor the Live cases had in rules 1 and 2.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Traffic, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, 0.5))
                    ' Filled as sw.g, 0.5, 0.5, sw.p, 0.5. With sw.g = 1.35 and sw.p = 1.5 the
                    ' text is 1.35*L1?0.5*L2?0.5*L3?1.5*L4+0.5*(L5|L6).
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4+{4}*(L5|L6)", sw.g.ToString(nf), 0.5.ToString(nf), 0.5.ToString(nf), sw.p.ToString(nf), 0.5.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)
                    'DLS 4 Selten Selten
                    '------------------------------------------------

                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    ''Nutzlast
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (MX-Konjunktiv)
                    'Lastfall 5-6 Nutzlast Konjunktiv

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 4 of six: rule 3 with case 1 at 1.0.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, 1.0))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Traffic, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, 0.5))
                    ' For sw.p = 1.5 this gives 1.0*L1?0.5*L2?0.5*L3?1.5*L4+0.5*(L5|L6), with
                    ' digits as nf renders them.
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4+{4}*(L5|L6)", 1.0.ToString(nf), 0.5.ToString(nf), 0.5.ToString(nf), sw.p.ToString(nf), 0.5.ToString(nf)), iLastGenerator)
                    ' Last rule for six cases in this branch. The seven-case branch follows.
                    bList.CombinationRules.Add(loadCombi)

                ElseIf Me.FEM.maxlf = 7 Then 'DLT Einwirkung(en)
                    'GZT ohne Momentkompensation
                    'Einwirkungskombinationen nach Zusammenstellung C1B1 Tabelle 3.1 (DIN EN 1990/NA:2010-12) für Brückenbau, LCG 2

                    'DLS 1 Charakteristisch
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (MX-Konjunktiv)
                    'Lastfälle 5-6-7 Schnee Konjunktiv
                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Seven cases with Loads.mR zero: three Live cases L2 to L4 at sw.p, snow at
                    ' L5, and the load trains at L6 and L7.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, sw.g))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.p))
                    ' Snow is at case 5 with the s0-dependent sw.Psi factor.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, sw.Psi(snow.s0(Distributedload.kN_m2))))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(7, ELoadCaseType.Traffic, sw.p))
                    ' Four arguments, not five: {1} is shared by L2 to L4, {2} is snow at L5, and
                    ' {3} is the factor of (L6|L7). The argument for {0} is already a string from
                    ' ToString(nf), so the :0.00 specifier leaves it as it is and nf alone decides
                    ' its digits.
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0:0.00}*L1?{1}*L2?{1}*L3?{1}*L4?{2}*L5+{3}*(L6|L7)", sw.g.ToString(nf), sw.p.ToString(nf), sw.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf), sw.p.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)

                    'DLS 2 Häufig
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    ''Nutzlast
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (MX-Konjunktiv)
                    'Lastfälle 5-6 Schnee Konjunktiv
                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 2 of seven: rule 1 with case 1 at 1.0.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, 1.0))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, sw.Psi(snow.s0(Distributedload.kN_m2))))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(7, ELoadCaseType.Traffic, sw.p))
                    ' The arguments are 1.0, sw.p, the snow factor and sw.p, in that order. With
                    ' 1.5 and 0.6 the text reads 1.0*L1?1.5*L2?1.5*L3?1.5*L4?0.6*L5+1.5*(L6|L7),
                    ' with digits as nf renders them.
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0:0.00}*L1?{1}*L2?{1}*L3?{1}*L4?{2}*L5+{3}*(L6|L7)", 1.0.ToString(nf), sw.p.ToString(nf), sw.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf), sw.p.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)
                    'DLS 3 QPerm
                    '------------------------------------------------

                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (MX-Konjunktiv)
                    'Lastfälle 5-6 Nutzlast Konjunktiv

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 3 of seven: the Live cases 2 to 4 and both load trains at 0.5.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, sw.g))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, 0.5))
                    ' Snow at case 5 takes sw.p.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(7, ELoadCaseType.Traffic, 0.5))
                    ' {1} = 0.5 covers L2 to L4, {2} = sw.p covers the snow case L5, and {3} = 0.5
                    ' covers the load trains. With sw.g = 1.35 and sw.p = 1.5 the text is
                    ' 1.35*L1?0.5*L2?0.5*L3?0.5*L4?1.5*L5+0.5*(L6|L7).
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0:0.00}*L1?{1}*L2?{1}*L3?{1}*L4?{2}*L5+{3}*(L6|L7)", sw.g.ToString(nf), 0.5.ToString(nf), sw.p.ToString(nf), 0.5.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)
                    'DLS 4 Selten Selten
                    '------------------------------------------------

                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    ''Nutzlast
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (MX-Konjunktiv)
                    'Lastfälle 5-6 Nutzlast Konjunktiv

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 4 of seven: rule 3 with case 1 at 1.0.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, 1.0))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(7, ELoadCaseType.Traffic, 0.5))
                    ' Same four-argument pattern as rule 3. Here too :0.00 leaves the already
                    ' formatted string unchanged.
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0:0.00}*L1?{1}*L2?{1}*L3?{1}*L4?{2}*L5+{3}*(L6|L7)", 1.0.ToString(nf), 0.5.ToString(nf), sw.p.ToString(nf), 0.5.ToString(nf)), iLastGenerator)
                    ' Last rule of the partial-area branch. A maxlf not equal to 6 or 7 reaches
                    ' End If with no rule added.
                    bList.CombinationRules.Add(loadCombi)
                End If
            End If
        Else
            ' No partial area loading. A non-zero Loads.mR selects layouts of six or seven cases.
            ' Otherwise the last branch handles five cases, and six for any other maxlf.
            If NotEquals0(Loads.mR(LineMoment.kNm_m)) Then
                'GZT exklusive Momentenkompensation
                If Me.FEM.maxlf = 6 Then 'DLT Einwirkung(en)
                    'Partielle Flächenlast & spezielle Kombination für die Momentenkompensation
                    'Einwirkungskombinationen nach Zusammenstellung C1B1 Tabelle 3.1 (DIN EN 1990/NA:2010-12) für Brückenbau, LCG 2

                    'DLS 1 Charakteristisch
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (Schnee DB)
                    ''Nutzlast
                    'Lastfall 5-6 DB

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 1 of six: L1 at sw.g, and L2 and L3 at sw.p.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, sw.g))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, sw.p))
                    ' Snow is at case 4, third from last.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.Psi(snow.s0(Distributedload.kN_m2))))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Traffic, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, sw.p))
                    ' Same placeholder layout as the partial six-case branch: sw.g, sw.p, sw.p,
                    ' snow factor, sw.p. With 1.2, 1.5 and 0.5 the text is
                    ' 1.2*L1?1.5*L2?1.5*L3?0.5*L4+1.5*(L5|L6).
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4+{4}*(L5|L6)", sw.g.ToString(nf), sw.p.ToString(nf), sw.p.ToString(nf), sw.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf), sw.p.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)

                    'DLS 2 Charakteristisch
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    ''Nutzlast
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (Schnee DB)
                    'Lastfall 5-6 DB

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 2 of six: L1 at 1.0.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, 1.0))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.Psi(snow.s0(Distributedload.kN_m2))))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Traffic, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, sw.p))
                    ' Only {0} differs from rule 1. L2 to L6 keep the same placeholders and
                    ' values.
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4+{4}*(L5|L6)", 1.0.ToString(nf), sw.p.ToString(nf), sw.p.ToString(nf), sw.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf), sw.p.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)

                    'DLS 3 QPerm
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (MX-Konjunktiv)
                    'Lastfall 5-6 Nutzlast Konjunktiv

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 3 of six: L2, L3 and both load trains at 0.5.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, sw.g))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, 0.5))
                    ' Snow at case 4 with sw.p.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Traffic, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, 0.5))
                    ' Filled with sw.g, 0.5, 0.5, sw.p, 0.5. For sw.g = 1.2 and sw.p = 1.5 this is
                    ' 1.2*L1?0.5*L2?0.5*L3?1.5*L4+0.5*(L5|L6).
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4+{4}*(L5|L6)", sw.g.ToString(nf), 0.5.ToString(nf), 0.5.ToString(nf), sw.p.ToString(nf), 0.5.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)
                    'DLS 4 Selten Selten
                    '------------------------------------------------

                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    ''Nutzlast
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (MX-Konjunktiv)
                    'Lastfall 5-6 Nutzlast Konjunktiv

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 4 of six: rule 3 with L1 at 1.0.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, 1.0))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Traffic, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, 0.5))
                    ' Gives 1.0*L1?0.5*L2?0.5*L3?1.5*L4+0.5*(L5|L6) for sw.p = 1.5, with digits as
                    ' nf renders them.
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4+{4}*(L5|L6)", 1.0.ToString(nf), 0.5.ToString(nf), 0.5.ToString(nf), sw.p.ToString(nf), 0.5.ToString(nf)), iLastGenerator)
                    ' Fourth rule for six cases with non-zero Loads.mR and no partial loading.
                    bList.CombinationRules.Add(loadCombi)

                ElseIf Me.FEM.maxlf = 7 Then 'DLT Einwirkung(en)
                    'Partielle Flächenlast & spezielle Kombination für die Momentenkompensation
                    'Einwirkungskombinationen nach Zusammenstellung C1B1 Tabelle 3.1 (DIN EN 1990/NA:2010-12) für Brückenbau, LCG 2

                    'DLS 1 Charakteristisch
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (Rx-Konjunktiv)
                    'Lastfall 5 (Schnee Konjunktiv)
                    ''Nutzlast
                    'Lastfall 6-7 (HZ-Konjunktiv)
                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Seven cases: the Live cases 2 to 4 at sw.p before snow.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, sw.g))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.p))
                    ' Snow is at case 5 with sw.Psi.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, sw.Psi(snow.s0(Distributedload.kN_m2))))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(7, ELoadCaseType.Traffic, sw.p))
                    ' Five arguments: {1} is used for L2 and L3 and {2} for L4, all sw.p. {3} is
                    ' snow and {4} is the load trains. With 1.2, 1.5 and 0.5 the text is
                    ' 1.2*L1?1.5*L2?1.5*L3?1.5*L4?0.5*L5+1.5*(L6|L7).
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{1}*L3?{2}*L4?{3}*L5+{4}*(L6|L7)", sw.g.ToString(nf), sw.p.ToString(nf), sw.p.ToString(nf), sw.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf), sw.p.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)

                    'DLS 2 Charakteristisch
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    ''Nutzlast
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (Rx-Konjunktiv)
                    'Lastfall 5 (Schnee Konjunktiv)
                    'Lastfall 6-7 (HZ-Konjunktiv)
                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 2 of seven: L1 at 1.0.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, 1.0))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, sw.Psi(snow.s0(Distributedload.kN_m2))))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(7, ELoadCaseType.Traffic, sw.p))
                    ' The placeholders are unchanged apart from {0}.
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{1}*L3?{2}*L4?{3}*L5+{4}*(L6|L7)", 1.0.ToString(nf), sw.p.ToString(nf), sw.p.ToString(nf), sw.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf), sw.p.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)

                    'DLS 3 QPerm
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (Rx-Konjunktiv)
                    'Lastfall 5 (Schnee Konjunktiv)
                    ''Nutzlast
                    'Lastfall 6-7 Nutzlast Konjunktiv

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 3 of seven: 0.5 on the Live cases 2 to 4 and on both load trains.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, sw.g))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, 0.5))
                    ' Snow at case 5 with sw.p.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(7, ELoadCaseType.Traffic, 0.5))
                    ' Here {1} fills L2 and {2} fills L3 and L4, all with 0.5, so changing one of
                    ' those arguments alters only part of the Live cases. With sw.g = 1.2 and sw.p
                    ' = 1.5 the text is 1.2*L1?0.5*L2?0.5*L3?0.5*L4?1.5*L5+0.5*(L6|L7).
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{2}*L4?{3}*L5+{4}*(L6|L7)", sw.g.ToString(nf), 0.5.ToString(nf), 0.5.ToString(nf), sw.p.ToString(nf), 0.5.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)
                    'DLS 4 Selten Selten
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    ''Nutzlast
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (Rx-Konjunktiv)
                    'Lastfall 5 (Schnee Konjunktiv)
                    'Lastfall 6-7 Nutzlast Konjunktiv

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 4 of seven: rule 3 with L1 at 1.0.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, 1.0))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(7, ELoadCaseType.Traffic, 0.5))
                    ' Same placeholder pattern as rule 3, with 1.0 at {0}.
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{2}*L4?{3}*L5+{4}*(L6|L7)", 1.0.ToString(nf), 0.5.ToString(nf), 0.5.ToString(nf), sw.p.ToString(nf), 0.5.ToString(nf)), iLastGenerator)
                    ' Last rule for seven cases. Any other maxlf in this branch appends nothing.
                    bList.CombinationRules.Add(loadCombi)
                End If
            Else
                'GZT ohne Momentkompensation
                If Me.FEM.maxlf = 5 Then 'CC3 Einwirkung(en)
                    'Partielle Flächenlast & spezielle Kombination für die Momentenkompensation
                    'Einwirkungskombinationen nach Zusammenstellung C1B1 Tabelle 3.1 (DIN EN 1990/NA:2010-12) für Brückenbau, LCG 2

                    'DLS 1 Charakteristisch
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    ''Nutzlast
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Schnee Konjunktiv)
                    'Lastfall 4 (Rx-Konjunktiv)
                    'Lastfall 5 (Schnee Konjunktiv)

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Five cases, the smallest layout: one Live case L2 at sw.p, snow at L3, and
                    ' the load trains at L4 and L5.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, sw.g))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, sw.p))
                    ' Snow is at case 3, third from last of five.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, sw.Psi(snow.s0(Distributedload.kN_m2))))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Traffic, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Traffic, sw.p))
                    ' Four arguments: sw.g, sw.p, the snow factor and sw.p. With 1.35, 1.5 and 0.6
                    ' the text reads 1.35*L1?1.5*L2?0.6*L3+1.5*(L4|L5).
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3+{3}*(L4|L5)", sw.g.ToString(nf), sw.p.ToString(nf), sw.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf), sw.p.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)

                    'DLS 2 Charakteristisch
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    ''Nutzlast
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Schnee Konjunktiv)
                    'Lastfall 4 (Rx-Konjunktiv)
                    'Lastfall 5 (Schnee Konjunktiv)

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 2 of five: L1 at 1.0.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, 1.0))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, sw.Psi(snow.s0(Distributedload.kN_m2))))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Traffic, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Traffic, sw.p))
                    ' Only {0} changes from rule 1.
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3+{3}*(L4|L5)", 1.0.ToString(nf), sw.p.ToString(nf), sw.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf), sw.p.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)

                    'DLS 3 QPerm
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    ''Nutzlast
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Schnee Konjunktiv)
                    'Lastfall 4 (Rx-Konjunktiv)
                    'Lastfall 5 (Schnee Konjunktiv)

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 3 of five: L2 and both load trains at 0.5.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, sw.g))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, 0.5))
                    ' Snow at case 3 with sw.p.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Traffic, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Traffic, 0.5))
                    ' Filled as sw.g, 0.5, sw.p, 0.5. For sw.g = 1.35 and sw.p = 1.5 the text is
                    ' 1.35*L1?0.5*L2?1.5*L3+0.5*(L4|L5).
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3+{3}*(L4|L5)", sw.g.ToString(nf), 0.5.ToString(nf), sw.p.ToString(nf), 0.5.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)

                    'DLS 4 Selten Selten
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    ''Nutzlast
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Schnee Konjunktiv)
                    'Lastfall 4 (Rx-Konjunktiv)
                    'Lastfall 5 (Schnee Konjunktiv)

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 4 of five: rule 3 with L1 at 1.0.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, 1.0))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Traffic, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Traffic, 0.5))
                    ' For sw.p = 1.5 the text is 1.0*L1?0.5*L2?1.5*L3+0.5*(L4|L5), with digits as
                    ' nf renders them.
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3+{3}*(L4|L5)", 1.0.ToString(nf), 0.5.ToString(nf), sw.p.ToString(nf), 0.5.ToString(nf)), iLastGenerator)
                    ' Fourth rule of the five-case layout.
                    bList.CombinationRules.Add(loadCombi)
                Else
                    'GZT ohne Momentkompensation
                    'Partielle Flächenlast & spezielle Kombination für die Momentenkompensation
                    'Einwirkungskombinationen nach Zusammenstellung C1B1 Tabelle 3.1 (DIN EN 1990/NA:2010-12) für Brückenbau, LCG 2

                    'DLS 1 Charakteristisch
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    ''Nutzlast
                    'Lastfall 4 (Schnee Konjunktiv)
                    'Lastfall 5 (Rx-Konjunktiv)
                    'Lastfall 6 (Schnee Konjunktiv)
                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' This Else takes every maxlf other than 5 and always lists cases 1 to 6: L2
                    ' and L3 at sw.p, snow at L4, and the load trains at L5 and L6.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, sw.g))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, sw.p))
                    ' Snow is at case 4 with sw.Psi.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.Psi(snow.s0(Distributedload.kN_m2))))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Traffic, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, sw.p))
                    ' {1} is shared by L2 and L3. The argument for {0} is already a string, so
                    ' :0.00 does not reformat it. With 1.35, 1.5 and 0.6 the text is
                    ' 1.35*L1?1.5*L2?1.5*L3?0.6*L4+1.5*(L5|L6).
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0:0.00}*L1?{1}*L2?{1}*L3?{2}*L4+{3}*(L5|L6)", sw.g.ToString(nf), sw.p.ToString(nf), sw.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf), sw.p.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)

                    'DLS 2 Charakteristisch
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    ''Nutzlast
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (Schnee Konjunktiv)
                    'Lastfall 5 (Rx-Konjunktiv)
                    'Lastfall 6 (Schnee Konjunktiv)
                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 2 of this layout: L1 at 1.0.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, 1.0))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.Psi(snow.s0(Distributedload.kN_m2))))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Traffic, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, sw.p))
                    ' Four arguments as in rule 1, with 1.0 at {0}.
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0:0.00}*L1?{1}*L2?{1}*L3?{2}*L4+{3}*(L5|L6)", 1.0.ToString(nf), sw.p.ToString(nf), sw.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf), sw.p.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)

                    'DLS 3 QPerm
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    ''Nutzlast
                    'Lastfall 4 (Schnee Konjunktiv)
                    'Lastfall 5 (Rx-Konjunktiv)
                    'Lastfall 6 (Schnee Konjunktiv)
                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 3: L2, L3 and both load trains at 0.5.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, sw.g))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, 0.5))
                    ' Snow at case 4 with sw.p.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Traffic, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, 0.5))
                    ' {1} = 0.5 fills L2 and L3, {2} = sw.p fills L4, and {3} = 0.5 fills (L5|L6).
                    ' With sw.g = 1.35 and sw.p = 1.5: 1.35*L1?0.5*L2?0.5*L3?1.5*L4+0.5*(L5|L6).
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0:0.00}*L1?{1}*L2?{1}*L3?{2}*L4+{3}*(L5|L6)", sw.g.ToString(nf), 0.5.ToString(nf), sw.p.ToString(nf), 0.5.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)
                    'DLS 4 Selten Selten
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    ''Nutzlast
                    'Lastfall 4 (Schnee Konjunktiv)
                    'Lastfall 5 (Rx-Konjunktiv)
                    'Lastfall 6 (Schnee Konjunktiv)
                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 4: rule 3 with L1 at 1.0.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, 1.0))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Traffic, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, 0.5))
                    ' Same four-argument pattern as rule 3.
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0:0.00}*L1?{1}*L2?{1}*L3?{2}*L4+{3}*(L5|L6)", 1.0.ToString(nf), 0.5.ToString(nf), sw.p.ToString(nf), 0.5.ToString(nf)), iLastGenerator)
                    ' Last rule of the non-polygon set. This branch appends four rules for any
                    ' maxlf, because the Else has no condition.
                    bList.CombinationRules.Add(loadCombi)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rule set used when isPolygonLoad is true. It applies the same three tests and the same
    ''' four-rule pattern as the non-polygon set. With partial area loading and non-zero Loads.mR it
    ''' accepts seven or eight cases, one fewer than the non-polygon set, so snow sits at L5 or L6.
    ''' As in the other set, only the final Else appends rules for every maxlf.
    ''' </summary>
    Private Sub CombiGenIsPolygonLoad()
        ' The components are read here again rather than shared with the other path, so each call
        ' sees the values current at that time.
        Dim sw As PartialSafetyFactor_SWE = Me.Pos.Loads.GetComponent(Of PartialSafetyFactor_SWE)()
        Dim snow As SnowLoad = Me.Pos.Loads.GetComponent(Of SnowLoad)
        Dim loadCombi As SellaVia.Calculation.LoadCombination
        ' Rules land in the same bList.CombinationRules as the rules of the non-polygon path.
        Dim bList As FemBearingList = FemBearingList.GetInstance
        Dim iLastGenerator As ILoadCombination

        ' Same partial-area test as in the non-polygon path.
        If DirectCast(Pos.Loads.GetComponent(Of Case5AreaLoadingSectioning)(), Case5AreaLoadingSectioning).IsPartialAreaLoading Then
            'TEILFLÄCHENBELASTUNG
            If NotEquals0(Loads.mR(LineMoment.kNm_m)) Then
                'GZT exklusive Momentenkompensation
                If Me.FEM.maxlf = 7 Then 'DLT Einwirkung(en)
                    'DLT Einwirkung(en)
                    'Spezielle Kombination für die Momentenkompensation
                    'Einwirkungskombinationen nach Zusammenstellung C1B1 Tabelle 3.1 (DIN EN 1990/NA:2010-12) für Brückenbau, LCG 2

                    'DLS 1 Charakteristisch
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (MX-Konjunktiv)
                    'Lastfall 5 (Schnee Konjunktiv)
                    ''Nutzlast
                    'Lastfall 6-7 (HZ-Konjunktiv, freigestellter Teil)

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 1 of seven (polygon, partial, non-zero Loads.mR): L1 at sw.g and the
                    ' Live cases 2 to 4 at sw.p.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, sw.g))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.p))
                    ' Snow is at case 5, third from last.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, sw.Psi(snow.s0(Distributedload.kN_m2))))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(7, ELoadCaseType.Traffic, sw.p))
                    ' {1} covers L2 and L3 and {2} covers L4, all sw.p. {3} is snow at L5 and {4}
                    ' is the load trains. With 1.35, 1.5 and 0.6:
                    ' 1.35*L1?1.5*L2?1.5*L3?1.5*L4?0.6*L5+1.5*(L6|L7).
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{1}*L3?{2}*L4?{3}*L5+{4}*(L6|L7)", sw.g.ToString(nf), sw.p.ToString(nf), sw.p.ToString(nf), sw.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf), sw.p.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)

                    'DLS 2 Charakteristisch
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    ''Nutzlast
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (MX-Konjunktiv)
                    'Lastfall 5 (Schnee Konjunktiv)
                    'Lastfall 6-7 (HZ-Konjunktiv, freigestellter Teil)

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 2 of seven: L1 at 1.0.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, 1.0))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, sw.Psi(snow.s0(Distributedload.kN_m2))))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(7, ELoadCaseType.Traffic, sw.p))
                    ' Only {0} differs from rule 1.
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{1}*L3?{2}*L4?{3}*L5+{4}*(L6|L7)", 1.0.ToString(nf), sw.p.ToString(nf), sw.p.ToString(nf), sw.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf), sw.p.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)

                    'DLS 3 QPerm
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (MX-Konjunktiv)
                    'Lastfall 5 (Schnee Konjunktiv)
                    ''Nutzlast
                    'Lastfall 6-7 Nutzlast Konjunktiv

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 3 of seven: the Live cases 2 to 4 and both load trains at 0.5.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, sw.g))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, 0.5))
                    ' Snow at case 5 with sw.p.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(7, ELoadCaseType.Traffic, 0.5))
                    ' Filled as sw.g, 0.5, 0.5, sw.p, 0.5, where {1} covers L2 and L3 and {2}
                    ' covers L4. With sw.g = 1.35 and sw.p = 1.5:
                    ' 1.35*L1?0.5*L2?0.5*L3?0.5*L4?1.5*L5+0.5*(L6|L7).
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{1}*L3?{2}*L4?{3}*L5+{4}*(L6|L7)", sw.g.ToString(nf), 0.5.ToString(nf), 0.5.ToString(nf), sw.p.ToString(nf), 0.5.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)

                    'DLS 4 Selten Selten
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    ''Nutzlast
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (MX-Konjunktiv)
                    'Lastfall 5 (Schnee Konjunktiv)
                    'Lastfall 6-7 Nutzlast Konjunktiv

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 4 of seven: rule 3 with L1 at 1.0.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, 1.0))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(7, ELoadCaseType.Traffic, 0.5))
                    ' Same mapping as rule 3, with 1.0 at {0}.
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{1}*L3?{2}*L4?{3}*L5+{4}*(L6|L7)", 1.0.ToString(nf), 0.5.ToString(nf), 0.5.ToString(nf), sw.p.ToString(nf), 0.5.ToString(nf)), iLastGenerator)
                    ' Last rule for seven cases. The eight-case branch follows.
                    bList.CombinationRules.Add(loadCombi)


                ElseIf Me.FEM.maxlf = 8 Then 'DLT Einwirkung(en)
                    'DLT Einwirkung(en)
                    'Spezielle Kombination für die Momentenkompensation
                    'Einwirkungskombinationen nach Zusammenstellung C1B1 Tabelle 3.1 (DIN EN 1990/NA:2010-12) für Brückenbau, LCG 2

                    'DLS 1 Charakteristisch
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (MX-Konjunktiv)
                    'Lastfall 5-6 (Schnee Konjunktiv)
                    ''Nutzlast
                    'Lastfall 7-8 (HZ-Konjunktiv, freigestellter Teil)

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Eight cases: four Live cases 2 to 5 at sw.p come before snow.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, sw.g))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, sw.p))
                    ' Snow is at case 6 with sw.Psi.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Live, sw.Psi(snow.s0(Distributedload.kN_m2))))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(7, ELoadCaseType.Traffic, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(8, ELoadCaseType.Traffic, sw.p))
                    ' {1} is used for L2 and L3, {2} for L4 and L5, {3} for snow at L6, and {4}
                    ' for (L7|L8). With 1.35, 1.5 and 0.6 the text is
                    ' 1.35*L1?1.5*L2?1.5*L3?1.5*L4?1.5*L5?0.6*L6+1.5*(L7|L8).
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{1}*L3?{2}*L4?{2}*L5?{3}*L6+{4}*(L7|L8)", sw.g.ToString(nf), sw.p.ToString(nf), sw.p.ToString(nf), sw.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf), sw.p.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)

                    'DLS 2 Charakteristisch
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    ''Nutzlast
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (MX-Konjunktiv)
                    'Lastfall 5-6 (Schnee Konjunktiv)
                    'Lastfall 7-8 (HZ-Konjunktiv, freigestellter Teil)

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 2 of eight: L1 at 1.0.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, 1.0))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Live, sw.Psi(snow.s0(Distributedload.kN_m2))))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(7, ELoadCaseType.Traffic, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(8, ELoadCaseType.Traffic, sw.p))
                    ' Only {0} changes from rule 1.
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{1}*L3?{2}*L4?{2}*L5?{3}*L6+{4}*(L7|L8)", 1.0.ToString(nf), sw.p.ToString(nf), sw.p.ToString(nf), sw.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf), sw.p.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)

                    'DLS 3 QPerm
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (MX-Konjunktiv)
                    'Lastfall 5-6 (Schnee Konjunktiv)
                    ''Nutzlast
                    'Lastfall 7-8 Nutzlast Konjunktiv

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 3 of eight: the Live cases 2 to 5 and both load trains at 0.5.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, sw.g))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, 0.5))
                    ' Snow at case 6 with sw.p.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(7, ELoadCaseType.Traffic, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(8, ELoadCaseType.Traffic, 0.5))
                    ' Filled as sw.g, 0.5, 0.5, sw.p, 0.5. With sw.g = 1.35 and sw.p = 1.5:
                    ' 1.35*L1?0.5*L2?0.5*L3?0.5*L4?0.5*L5?1.5*L6+0.5*(L7|L8).
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{1}*L3?{2}*L4?{2}*L5?{3}*L6+{4}*(L7|L8)", sw.g.ToString(nf), 0.5.ToString(nf), 0.5.ToString(nf), sw.p.ToString(nf), 0.5.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)

                    'DLS 4 Selten Selten
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    ''Nutzlast
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (MX-Konjunktiv)
                    'Lastfall 5-6 (Schnee Konjunktiv)
                    'Lastfall 7-8 Nutzlast Konjunktiv

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 4 of eight: rule 3 with L1 at 1.0.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, 1.0))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(7, ELoadCaseType.Traffic, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(8, ELoadCaseType.Traffic, 0.5))
                    ' For sw.p = 1.5 this is
                    ' 1.0*L1?0.5*L2?0.5*L3?0.5*L4?0.5*L5?1.5*L6+0.5*(L7|L8), with digits as nf
                    ' renders them.
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{1}*L3?{2}*L4?{2}*L5?{3}*L6+{4}*(L7|L8)", 1.0.ToString(nf), 0.5.ToString(nf), 0.5.ToString(nf), sw.p.ToString(nf), 0.5.ToString(nf)), iLastGenerator)

                    ' Fourth rule for eight cases. A maxlf other than 7 or 8 in this branch
                    ' appends nothing.
                    bList.CombinationRules.Add(loadCombi)
                End If
            Else
                'GZT ohne Momentkompensation
                If Me.FEM.maxlf = 6 Then 'DLT Einwirkung(en)
                    'Partielle Flächenlast & spezielle Kombination für die Momentenkompensation
                    'Einwirkungskombinationen nach Zusammenstellung C1B1 Tabelle 3.1 (DIN EN 1990/NA:2010-12) für Brückenbau, LCG 2

                    'DLS 1 Charakteristisch
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (MX-Konjunktiv)
                    'Lastfall 4 (MX-Konjunktiv)
                    'Lastfälle 5-6 Schnee Konjunktiv
                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Partial loading with Loads.mR zero, six cases: L1 at sw.g, and L2 and L3 at
                    ' sw.p.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, sw.g))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, sw.p))
                    ' Snow is at case 4 with sw.Psi.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.Psi(snow.s0(Distributedload.kN_m2))))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Traffic, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, sw.p))
                    ' Five arguments: {1} and {2} are sw.p for L2 and L3, {3} is snow and {4} is
                    ' the load trains. With 1.35, 1.5 and 0.6:
                    ' 1.35*L1?1.5*L2?1.5*L3?0.6*L4+1.5*(L5|L6).
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4+{4}*(L5|L6)", sw.g.ToString(nf), sw.p.ToString(nf), sw.p.ToString(nf), sw.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf), sw.p.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)

                    'DLS 2 Häufig
                    '------------------------------------------------

                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    ''Nutzlast
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (MX-Konjunktiv)
                    'Lastfälle 5-6 Schnee Konjunktiv
                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 2 of six: L1 at 1.0.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, 1.0))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.Psi(snow.s0(Distributedload.kN_m2))))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Traffic, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, sw.p))
                    ' Only {0} differs from rule 1.
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4+{4}*(L5|L6)", 1.0.ToString(nf), sw.p.ToString(nf), sw.p.ToString(nf), sw.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf), sw.p.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)

                    'DLS 3 QPerm
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (MX-Konjunktiv)
                    'Lastfall 5-6 Nutzlast Konjunktiv

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 3 of six: L2, L3 and both load trains at 0.5.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, sw.g))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, 0.5))
                    ' Snow at case 4 with sw.p.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Traffic, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, 0.5))
                    ' Filled as sw.g, 0.5, 0.5, sw.p, 0.5. With sw.g = 1.35 and sw.p = 1.5:
                    ' 1.35*L1?0.5*L2?0.5*L3?1.5*L4+0.5*(L5|L6).
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4+{4}*(L5|L6)", sw.g.ToString(nf), 0.5.ToString(nf), 0.5.ToString(nf), sw.p.ToString(nf), 0.5.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)
                    'DLS 4 Selten Selten
                    '------------------------------------------------

                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    ''Nutzlast
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (MX-Konjunktiv)
                    'Lastfall 5-6 Nutzlast Konjunktiv

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 4 of six: rule 3 with L1 at 1.0.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, 1.0))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Traffic, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, 0.5))
                    ' Same mapping as rule 3, with 1.0 at {0}.
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4+{4}*(L5|L6)", 1.0.ToString(nf), 0.5.ToString(nf), 0.5.ToString(nf), sw.p.ToString(nf), 0.5.ToString(nf)), iLastGenerator)
                    ' Last rule for six cases. The seven-case branch follows.
                    bList.CombinationRules.Add(loadCombi)

                ElseIf Me.FEM.maxlf = 7 Then 'DLT Einwirkung(en)
                    'Partielle Flächenlast & spezielle Kombination für die Momentenkompensation
                    'Einwirkungskombinationen nach Zusammenstellung C1B1 Tabelle 3.1 (DIN EN 1990/NA:2010-12) für Brückenbau, LCG 2

                    'DLS 1 Charakteristisch
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (Rx-Konjunktiv)
                    'Lastfall 5 (Schnee Konjunktiv)
                    ''Nutzlast
                    'Lastfall 6-7 (HZ-Konjunktiv)
                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Seven cases: the Live cases 2 to 4 at sw.p before snow.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, sw.g))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.p))
                    ' Snow is at case 5 with sw.Psi.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, sw.Psi(snow.s0(Distributedload.kN_m2))))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(7, ELoadCaseType.Traffic, sw.p))
                    ' {1} covers L2 and L3 and {2} covers L4, all sw.p. {3} is snow and {4} is
                    ' (L6|L7). With 1.35, 1.5 and 0.6:
                    ' 1.35*L1?1.5*L2?1.5*L3?1.5*L4?0.6*L5+1.5*(L6|L7).
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{1}*L3?{2}*L4?{3}*L5+{4}*(L6|L7)", sw.g.ToString(nf), sw.p.ToString(nf), sw.p.ToString(nf), sw.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf), sw.p.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)

                    'DLS 2 Charakteristisch
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    ''Nutzlast
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (Rx-Konjunktiv)
                    'Lastfall 5 (Schnee Konjunktiv)
                    'Lastfall 6-7 (HZ-Konjunktiv)
                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 2 of seven: L1 at 1.0.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, 1.0))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, sw.Psi(snow.s0(Distributedload.kN_m2))))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(7, ELoadCaseType.Traffic, sw.p))
                    ' Only {0} changes from rule 1.
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{1}*L3?{2}*L4?{3}*L5+{4}*(L6|L7)", 1.0.ToString(nf), sw.p.ToString(nf), sw.p.ToString(nf), sw.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf), sw.p.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)

                    'DLS 3 QPerm
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (Rx-Konjunktiv)
                    'Lastfall 5 (Schnee Konjunktiv)
                    ''Nutzlast
                    'Lastfall 6-7 Nutzlast Konjunktiv

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 3 of seven: the Live cases 2 to 4 and both load trains at 0.5.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, sw.g))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, 0.5))
                    ' Snow at case 5 with sw.p.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(7, ELoadCaseType.Traffic, 0.5))
                    ' Four arguments: {1} = 0.5 is shared by L2 to L4, {2} = sw.p is snow and {3}
                    ' = 0.5 is the load trains. The :0.00 on {0} leaves the preformatted string
                    ' from ToString(nf) unchanged. With sw.g = 1.35 and sw.p = 1.5:
                    ' 1.35*L1?0.5*L2?0.5*L3?0.5*L4?1.5*L5+0.5*(L6|L7).
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0:0.00}*L1?{1}*L2?{1}*L3?{1}*L4?{2}*L5+{3}*(L6|L7)", sw.g.ToString(nf), 0.5.ToString(nf), sw.p.ToString(nf), 0.5.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)
                    'DLS 4 Selten Selten
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    ''Nutzlast
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (Rx-Konjunktiv)
                    'Lastfall 5 (Schnee Konjunktiv)
                    'Lastfall 6-7 Nutzlast Konjunktiv

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 4 of seven: rule 3 with L1 at 1.0.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, 1.0))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(7, ELoadCaseType.Traffic, 0.5))
                    ' Same four-argument pattern as rule 3.
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0:0.00}*L1?{1}*L2?{1}*L3?{1}*L4?{2}*L5+{3}*(L6|L7)", 1.0.ToString(nf), 0.5.ToString(nf), sw.p.ToString(nf), 0.5.ToString(nf)), iLastGenerator)
                    ' Last rule of the polygon partial-area branch. A maxlf other than 6 or 7 with
                    ' Loads.mR zero appends nothing.
                    bList.CombinationRules.Add(loadCombi)
                End If
            End If
        Else
            'GZT ohne Momentkompensation
            If NotEquals0(Loads.mR(LineMoment.kNm_m)) Then
                'GZT exklusive Momentenkompensation
                If Me.FEM.maxlf = 6 Then 'CC2 Einwirkung(en)
                    'Partielle Flächenlast & spezielle Kombination für die Momentenkompensation
                    'Einwirkungskombinationen nach Zusammenstellung C1B1 Tabelle 3.1 (DIN EN 1990/NA:2010-12) für Brückenbau, LCG 2

                    'DLS 1 Charakteristisch
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (Schnee DB)
                    ''Nutzlast
                    'Lastfall 5-6 DB

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' No partial loading, non-zero Loads.mR, six cases: L1 at sw.g, and L2 and L3
                    ' at sw.p.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, sw.g))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, sw.p))
                    ' Snow is at case 4 with sw.Psi.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.Psi(snow.s0(Distributedload.kN_m2))))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Traffic, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, sw.p))
                    ' Filled as sw.g, sw.p, sw.p, the snow factor and sw.p. With 1.2, 1.5 and 0.5:
                    ' 1.2*L1?1.5*L2?1.5*L3?0.5*L4+1.5*(L5|L6).
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4+{4}*(L5|L6)", sw.g.ToString(nf), sw.p.ToString(nf), sw.p.ToString(nf), sw.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf), sw.p.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)

                    'DLS 2 Charakteristisch
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    ''Nutzlast
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (Schnee DB)
                    'Lastfall 5-6 DB

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 2 of six: L1 at 1.0.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, 1.0))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.Psi(snow.s0(Distributedload.kN_m2))))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Traffic, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, sw.p))
                    ' Only {0} differs from rule 1.
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4+{4}*(L5|L6)", 1.0.ToString(nf), sw.p.ToString(nf), sw.p.ToString(nf), sw.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf), sw.p.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)

                    'DLS 3 QPerm
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (MX-Konjunktiv)
                    'Lastfall 5-6 Nutzlast Konjunktiv

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 3 of six: L2, L3 and both load trains at 0.5.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, sw.g))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, 0.5))
                    ' Snow at case 4 with sw.p.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Traffic, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, 0.5))
                    ' With sw.g = 1.2 and sw.p = 1.5 the text is
                    ' 1.2*L1?0.5*L2?0.5*L3?1.5*L4+0.5*(L5|L6).
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4+{4}*(L5|L6)", sw.g.ToString(nf), 0.5.ToString(nf), 0.5.ToString(nf), sw.p.ToString(nf), 0.5.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)
                    'DLS 4 Selten Selten
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    ''Nutzlast
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (MX-Konjunktiv)
                    'Lastfall 5-6 Nutzlast Konjunktiv

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 4 of six: rule 3 with L1 at 1.0.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, 1.0))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Traffic, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, 0.5))
                    ' Same mapping as rule 3, with 1.0 at {0}.
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4+{4}*(L5|L6)", 1.0.ToString(nf), 0.5.ToString(nf), 0.5.ToString(nf), sw.p.ToString(nf), 0.5.ToString(nf)), iLastGenerator)
                    ' Fourth rule for six cases. The seven-case branch follows.
                    bList.CombinationRules.Add(loadCombi)


                ElseIf Me.FEM.maxlf = 7 Then 'CC3 Einwirkung(en)
                    'Partielle Flächenlast & spezielle Kombination für die Momentenkompensation
                    'Einwirkungskombinationen nach Zusammenstellung C1B1 Tabelle 3.1 (DIN EN 1990/NA:2010-12) für Brückenbau, LCG 2

                    'DLS 1 Charakteristisch
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (Rx-Konjunktiv)
                    'Lastfall 5 (Schnee Konjunktiv)
                    ''Nutzlast
                    'Lastfall 6-7 (HZ-Konjunktiv)
                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Seven cases: the Live cases 2 to 4 at sw.p, snow at L5, and the load trains
                    ' at L6 and L7.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, sw.g))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.p))
                    ' Snow is at case 5 with sw.Psi.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, sw.Psi(snow.s0(Distributedload.kN_m2))))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(7, ELoadCaseType.Traffic, sw.p))
                    ' {1} fills L2 and {2} fills L3 and L4, all sw.p. {3} is snow and {4} is the
                    ' load trains. With 1.2, 1.5 and 0.5:
                    ' 1.2*L1?1.5*L2?1.5*L3?1.5*L4?0.5*L5+1.5*(L6|L7).
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{2}*L4?{3}*L5+{4}*(L6|L7)", sw.g.ToString(nf), sw.p.ToString(nf), sw.p.ToString(nf), sw.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf), sw.p.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)

                    'DLS 2 Charakteristisch
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    ''Nutzlast
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (Rx-Konjunktiv)
                    'Lastfall 5 (Schnee Konjunktiv)
                    'Lastfall 6-7 (HZ-Konjunktiv)
                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 2 of seven: L1 at 1.0.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, 1.0))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, sw.Psi(snow.s0(Distributedload.kN_m2))))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(7, ELoadCaseType.Traffic, sw.p))
                    ' Only {0} changes from rule 1.
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{2}*L4?{3}*L5+{4}*(L6|L7)", 1.0.ToString(nf), sw.p.ToString(nf), sw.p.ToString(nf), sw.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf), sw.p.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)

                    'DLS 3 QPerm
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (Rx-Konjunktiv)
                    'Lastfall 5 (Schnee Konjunktiv)
                    ''Nutzlast
                    'Lastfall 6-7 Nutzlast Konjunktiv

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 3 of seven: the Live cases 2 to 4 and both load trains at 0.5.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, sw.g))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, 0.5))
                    ' Snow at case 5 with sw.p.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(7, ELoadCaseType.Traffic, 0.5))
                    ' Filled as sw.g, 0.5, 0.5, sw.p, 0.5, where {1} fills L2 and {2} fills L3 and
                    ' L4. With sw.g = 1.2 and sw.p = 1.5:
                    ' 1.2*L1?0.5*L2?0.5*L3?0.5*L4?1.5*L5+0.5*(L6|L7).
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{2}*L4?{3}*L5+{4}*(L6|L7)", sw.g.ToString(nf), 0.5.ToString(nf), 0.5.ToString(nf), sw.p.ToString(nf), 0.5.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)
                    'DLS 4 Selten Selten
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    ''Nutzlast
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (Rx-Konjunktiv)
                    'Lastfall 5 (Schnee Konjunktiv)
                    'Lastfall 6-7 Nutzlast Konjunktiv

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 4 of seven: rule 3 with L1 at 1.0.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, 1.0))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(7, ELoadCaseType.Traffic, 0.5))
                    ' Same mapping as rule 3, with 1.0 at {0}.
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{2}*L4?{3}*L5+{4}*(L6|L7)", 1.0.ToString(nf), 0.5.ToString(nf), 0.5.ToString(nf), sw.p.ToString(nf), 0.5.ToString(nf)), iLastGenerator)
                    ' Last rule for seven cases. Any other maxlf with non-zero Loads.mR and no
                    ' partial loading appends nothing.
                    bList.CombinationRules.Add(loadCombi)
                End If
            Else
                ' Five cases: one Live case L2 before snow at L3, and the load trains at L4 and
                ' L5. Every other maxlf goes to the Else below, which always writes six cases.
                If Me.FEM.maxlf = 5 Then 'CC3 Einwirkung(en)
                    'Comment: Nur geringere Lastfallnummern.
                    'Partielle Flächenlast & spezielle Kombination für die Momentenkompensation
                    'Einwirkungskombinationen nach Zusammenstellung C1B1 Tabelle 3.1 (DIN EN 1990/NA:2010-12) für Brückenbau, LCG 2

                    'DLS 1 Charakteristisch
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    ''Nutzlast
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Schnee Konjunktiv)
                    'Lastfall 4 (Rx-Konjunktiv)
                    'Lastfall 5 (Schnee Konjunktiv)

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 1 of five: L1 at sw.g and L2 at sw.p.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, sw.g))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, sw.p))
                    ' Snow is at case 3 with sw.Psi.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, sw.Psi(snow.s0(Distributedload.kN_m2))))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Traffic, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Traffic, sw.p))
                    ' Four arguments: sw.g, sw.p, the snow factor and sw.p. With 1.35, 1.5 and
                    ' 0.6: 1.35*L1?1.5*L2?0.6*L3+1.5*(L4|L5).
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3+{3}*(L4|L5)", sw.g.ToString(nf), sw.p.ToString(nf), sw.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf), sw.p.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)

                    'DLS 2 Charakteristisch
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    ''Nutzlast
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Schnee Konjunktiv)
                    'Lastfall 4 (Rx-Konjunktiv)
                    'Lastfall 5 (Schnee Konjunktiv)

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 2 of five: L1 at 1.0.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, 1.0))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, sw.Psi(snow.s0(Distributedload.kN_m2))))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Traffic, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Traffic, sw.p))
                    ' Only {0} differs from rule 1.
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3+{3}*(L4|L5)", 1.0.ToString(nf), sw.p.ToString(nf), sw.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf), sw.p.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)

                    'DLS 3 QPerm
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    ''Nutzlast
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Schnee Konjunktiv)
                    'Lastfall 4 (Rx-Konjunktiv)
                    'Lastfall 5 (Schnee Konjunktiv)

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 3 of five: L2 and both load trains at 0.5.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, sw.g))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, 0.5))
                    ' Snow at case 3 with sw.p.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Traffic, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Traffic, 0.5))
                    ' With sw.g = 1.35 and sw.p = 1.5 the text is
                    ' 1.35*L1?0.5*L2?1.5*L3+0.5*(L4|L5).
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3+{3}*(L4|L5)", sw.g.ToString(nf), 0.5.ToString(nf), sw.p.ToString(nf), 0.5.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)


                    'DLS 4 Selten Selten
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    ''Nutzlast
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Schnee Konjunktiv)
                    'Lastfall 4 (Rx-Konjunktiv)
                    'Lastfall 5 (Schnee Konjunktiv)

                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 4 of five: rule 3 with L1 at 1.0.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, 1.0))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Traffic, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Traffic, 0.5))
                    ' For sw.p = 1.5 this gives 1.0*L1?0.5*L2?1.5*L3+0.5*(L4|L5), with digits as
                    ' nf renders them.
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3+{3}*(L4|L5)", 1.0.ToString(nf), 0.5.ToString(nf), sw.p.ToString(nf), 0.5.ToString(nf)), iLastGenerator)
                    ' Fourth rule of the five-case layout.
                    bList.CombinationRules.Add(loadCombi)
                Else 'CC3 Einwirkung(en)
                    'Partielle Flächenlast & spezielle Kombination für die Momentenkompensation
                    'Einwirkungskombinationen nach Zusammenstellung C1B1 Tabelle 3.1 (DIN EN 1990/NA:2010-12) für Brückenbau, LCG 2

                    'DLS 1 Charakteristisch
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    ''Nutzlast
                    'Lastfall 4 (Schnee Konjunktiv)
                    'Lastfall 5 (Rx-Konjunktiv)
                    'Lastfall 6 (Schnee Konjunktiv)
                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Reached for any maxlf other than 5. It always lists cases 1 to 6: L2 and L3
                    ' at sw.p, snow at L4, and the load trains at L5 and L6.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, sw.g))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, sw.p))
                    ' Snow is at case 4 with sw.Psi.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.Psi(snow.s0(Distributedload.kN_m2))))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Traffic, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, sw.p))
                    ' {1} is shared by L2 and L3, {2} is snow and {3} is (L5|L6). The :0.00 leaves
                    ' the preformatted {0} string as it is. With 1.35, 1.5 and 0.6:
                    ' 1.35*L1?1.5*L2?1.5*L3?0.6*L4+1.5*(L5|L6).
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0:0.00}*L1?{1}*L2?{1}*L3?{2}*L4+{3}*(L5|L6)", sw.g.ToString(nf), sw.p.ToString(nf), sw.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf), sw.p.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)

                    'DLS 2 Charakteristisch
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    ''Nutzlast
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    'Lastfall 4 (Schnee Konjunktiv)
                    'Lastfall 5 (Rx-Konjunktiv)
                    'Lastfall 6 (Schnee Konjunktiv)
                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 2 of this layout: L1 at 1.0.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, 1.0))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.Psi(snow.s0(Distributedload.kN_m2))))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Traffic, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, sw.p))
                    ' Four arguments as in rule 1, with 1.0 at {0}.
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0:0.00}*L1?{1}*L2?{1}*L3?{2}*L4+{3}*(L5|L6)", 1.0.ToString(nf), sw.p.ToString(nf), sw.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf), sw.p.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)

                    'DLS 3 QPerm
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    ''Nutzlast
                    'Lastfall 4 (Schnee Konjunktiv)
                    'Lastfall 5 (Rx-Konjunktiv)
                    'Lastfall 6 (Schnee Konjunktiv)
                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 3: L2, L3 and both load trains at 0.5.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, sw.g))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, 0.5))
                    ' Snow at case 4 with sw.p.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Traffic, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, 0.5))
                    ' {1} = 0.5 fills L2 and L3, {2} = sw.p fills L4, and {3} = 0.5 fills (L5|L6).
                    ' With sw.g = 1.35 and sw.p = 1.5: 1.35*L1?0.5*L2?0.5*L3?1.5*L4+0.5*(L5|L6).
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0:0.00}*L1?{1}*L2?{1}*L3?{2}*L4+{3}*(L5|L6)", sw.g.ToString(nf), 0.5.ToString(nf), sw.p.ToString(nf), 0.5.ToString(nf)), iLastGenerator)
                    bList.CombinationRules.Add(loadCombi)
                    'DLS 4 Selten Selten
                    '------------------------------------------------
                    ''Eigenlast
                    'Lastfall 1 (Rx-Determinante)
                    'Lastfall 2 (Rx-Konjunktiv)
                    'Lastfall 3 (Rx-Konjunktiv)
                    ''Nutzlast
                    'Lastfall 4 (Schnee Konjunktiv)
                    'Lastfall 5 (Rx-Konjunktiv)
                    'Lastfall 6 (Schnee Konjunktiv)
                    ''GZT M1 Tabelle 2.6 Querlaststreifen
                    iLastGenerator = New FentaVan.Calculation.LoadCombination()
                    ' Rule 4: rule 3 with L1 at 1.0.
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(1, ELoadCaseType.General, 1.0))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, sw.p))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(5, ELoadCaseType.Traffic, 0.5))
                    iLastGenerator.SubLoadCaseTerms.Add(iLastGenerator.CreateNewLoadCaseTerm(6, ELoadCaseType.Traffic, 0.5))
                    ' Same four-argument pattern as rule 3, with 1.0 at {0}.
                    loadCombi = New LoadCombinationObjectTree(String.Format("{0:0.00}*L1?{1}*L2?{1}*L3?{2}*L4+{3}*(L5|L6)", 1.0.ToString(nf), 0.5.ToString(nf), sw.p.ToString(nf), 0.5.ToString(nf)), iLastGenerator)
                    ' Last rule of the polygon set. This branch appends four rules for any maxlf
                    ' other than 5, because the Else has no condition.
                    bList.CombinationRules.Add(loadCombi)
                End If
            End If
        End If

    End Sub


#End Region

End Class
End Namespace
