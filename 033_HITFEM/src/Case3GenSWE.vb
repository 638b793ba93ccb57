' Adds snow and train loading on top of the Case3 load generation from Case3GenDIN, and replaces
' its load combinations. LoadGen runs the base generation first. It then refreshes the highest
' load case number on FEM and appends three cases after it: two snow area strips, split at a
' bearing node or at the middle node row, and one line load from LoadTrain. CombiGen picks a fixed
' case layout from FEM.maxLF and from whether mR is non-zero, then adds four combination rules to
' the list FemBearingList holds. In every layout the two cases before the last get the Psi factor,
' which is where LoadGen's snow strips land when its three cases end the numbering.
Imports HIT.Project
Imports SellaVia.Math
Imports FentaVan.Calculation
Imports SellaVia.Measurement
Imports SellaVia.Calculation
Imports SellaVia.FEM

''' <summary>
''' The attribute arguments are passed as they stand. The class keeps the base constructor and
''' overrides only load generation and combination generation.
''' </summary>
<HIT.FEM.FemGenerationAttribute(1, "Case3", "SWE, SWE HIT2")> _
Public Class Case3GenSWE
    Inherits Case3GenDIN

    Public Sub New(ByVal serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    ''' <summary>
    ''' The order of steps matters here. The base cases are generated first, FEM.maxLF is refreshed,
    ''' and only then are the new cases numbered from it. Whichever split branch runs, the snow
    ''' strips always take lastLF and lastLF + 1 and the train line load takes lastLF + 2, so
    ''' CombiGen can find them by position.
    ''' </summary>
    Public Overrides Sub LoadGen()
        ' This must stay first, because SetMaxLoadCaseNumber below counts the cases present on
        ' FEM, and the base cases have to exist by then for the new numbers to follow them.
        MyBase.LoadGen()
        Dim loads As LoadsCase2To3 = Me.Pos.Loads.GetComponent(Of LoadsCase2To3)()
        ' Both strips get sw.MueSnow times s0 read in kN/m², so they always carry the same
        ' intensity and differ only in their Y range.
        Dim snowloads As SnowLoad = Me.Pos.Loads.GetComponent(Of SnowLoad)()
        ' Supplies a in metres and q in kN/m for the free line load in the third new case.
        Dim trainLoads As LoadTrain = Me.Pos.Loads.GetComponent(Of LoadTrain)()

        ' Refreshes FEM.maxLF from the cases now defined, so lastLF is the first free number.
        ' Example: if the base leaves cases 1 to 4, lastLF is 5, the snow strips become cases 5
        ' and 6 and the train load becomes case 7, which matches a seven-case layout in CombiGen.
        Me.FEM.SetMaxLoadCaseNumber()
        Dim lastLF As Integer = Me.FEM.maxLF + 1

        ' LoadGen uses only MueSnow from this component, while CombiGen reads the same component
        ' type for its combination factors.
        Dim sw As PartialSafetyFactor_SWE = Me.Pos.Loads.GetComponent(Of PartialSafetyFactor_SWE)()

        'Geometrische Daten einlesen
        Dim fLaenge As Double = Me.FEM.Knoten(Me.FEM.nK - Me.FEM.nKy + 1).X - Me.FEM.Knoten(1).X
        ' The extents come from fixed node indices rather than a search. fLaenge is the X distance
        ' from node 1 to node nK - nKy + 1, and fHoehe is the Y distance from node 1 to node nKy.
        ' Both are differences from node 1, so they do not depend on where the mesh starts,
        ' provided those nodes sit at the far ends.
        Dim fHoehe As Double = Me.FEM.Knoten(Me.FEM.nKy).Y - Me.FEM.Knoten(1).Y
        ' This stays 0 when FEFirstNodeBearingLeft is not above 0, and a value of 0 sends the
        ' split to the middle node row below.
        Dim fStriche As Double = 0
        ' The X bounds of every load are absolute, running from XAnf to XAnf + fLaenge. The Y
        ' bounds below are offsets from node 1, running from 0 up to fHoehe.
        Dim XAnf As Double = Me.FEM.Knoten(1).X
        'Prüfung ob umlaufend oder einseitig gelagert, sowieo Höhe des Daches --> Schneelast

        'aufgeteilte Lagerung
        If FEFirstNodeBearingLeft > 0 Then
            ' This is the height of the first left bearing node above node 1, and it becomes the Y
            ' line dividing the two snow strips. Example: node 1 at Y 0.4 and the bearing node at
            ' Y 2.9 give fStriche 2.5.
            fStriche = Me.FEM.Knoten(FEFirstNodeBearingLeft).Y - Me.FEM.Knoten(1).Y
        End If

        ' The split must exceed 0.1 in the model's length unit. A split at or below that,
        ' including a bearing node level with node 1 or below it, uses the middle row instead of a
        ' lower strip with zero or negative height.
        If fStriche > 0.1 Then  ' vorgesehene Striche erreicht, wird unterschieden zwischen einseitig und umlaufend gelagert
            ' The lower strip goes into case lastLF, running from Y offset 0 to fStriche across
            ' the full length. With the example above it covers 0 to 2.5.
            FemModeling.SetPartAreaLoad(lastLF, sw.MueSnow * snowloads.s0(Distributedload.kN_m2), XAnf, 0, XAnf + fLaenge, fStriche, "Schneelast", "p")
            ' The upper strip goes into case lastLF + 1, running from fStriche to fHoehe. The two
            ' strips share the split line, so together they cover the height from 0 to fHoehe
            ' without a gap or an overlap.
            FemModeling.SetPartAreaLoad(lastLF + 1, sw.MueSnow * snowloads.s0(Distributedload.kN_m2), XAnf, fStriche, XAnf + fLaenge, fHoehe, "Schneelast", "p")
        Else
            ' nKy / 2 is a Double, rounded with halves away from zero. nKy = 9 gives
            ' 4.5, so node 5; nKy = 11 gives 5.5, so node 6; an even nKy gives exactly nKy /
            ' 2. posY is that node's Y offset from node 1, like fStriche and fHoehe.
            Dim posY As Double = Me.FEM.Knoten(Convert.ToInt32(Math.Round(Me.FEM.nKy / 2, MidpointRounding.AwayFromZero))).Y - Me.FEM.Knoten(1).Y
            ' This is the same lower strip in case lastLF, but bounded by the middle-row offset
            ' posY instead of a bearing node.
            FemModeling.SetPartAreaLoad(lastLF, sw.MueSnow * snowloads.s0(Distributedload.kN_m2), XAnf, 0, XAnf + fLaenge, posY, "Schneelast", "p")
            ' The upper strip keeps case number lastLF + 1 as in the bearing branch, so the
            ' combination rules do not depend on which branch ran.
            FemModeling.SetPartAreaLoad(lastLF + 1, sw.MueSnow * snowloads.s0(Distributedload.kN_m2), XAnf, posY, XAnf + fLaenge, fHoehe, "Schneelast", "p")
        End If

        Dim slabGeo As Case2SlabGeometrie = Me.Pos.Geometry.GetComponent(Of Case2SlabGeometrie)()

        ' The train load goes into case lastLF + 2 as a free line load along X. It is built from
        ' XAnf, trainLoads.a in metres, fLaenge and trainLoads.q in kN/m, and the False argument
        ' and the two labels are passed to FemModeling as they stand.
        FemModeling.SetFreeLineLoad(lastLF + 2, "X", XAnf, trainLoads.a(Linear.m), fLaenge, trainLoads.q(Lineload.kN_m), False, "Lastzug", "LT")

    End Sub

    ''' <summary>
    ''' Builds the combination rules without calling the base version. The branch depends on two
    ''' things: whether mR is non-zero, and FEM.maxLF. With mR set the method accepts 7 or 8 cases,
    ''' otherwise 6 or 7, and for any other maxLF no rule is added. Each accepted layout gets four
    ''' rules: the permanent factor g or 1, crossed with two patterns. One pattern gives Psi to the
    ''' pair before the last case and p to the other transient cases. The other gives p to that pair
    ''' and 0.5 to the rest.
    ''' </summary>
    Public Overrides Sub CombiGen()
        ' Only g, p and Psi come from this component. The literal 1 and 0.5 factors are written
        ' inline in each combination.
        Dim pSFactor As PartialSafetyFactor_SWE = Me.Pos.Loads.GetComponent(Of PartialSafetyFactor_SWE)()
        ' Only mR is read from this component, as a line moment in kNm/m, to choose between the
        ' two families of layouts.
        Dim SWeloads As LoadsCase2To3 = Me.Pos.Loads.GetComponent(Of LoadsCase2To3)()
        ' s0 in kN/m² is the argument passed to pSFactor.Psi, so that factor can vary with the
        ' snow load value.
        Dim snowloads As SnowLoad = Me.Pos.Loads.GetComponent(Of SnowLoad)()
        Dim loadComb As ILoadCombination
        Dim loadCombiRuleTree As SellaVia.Calculation.LoadCombination
        ' Every rule built below is appended to CombinationRules on the object GetInstance
        ' returns. Nothing in this method clears that collection, so each call appends four more
        ' rules to whatever it already holds.
        Dim col_LoadCombRules As FemBearingList = FemBearingList.GetInstance

        ' A magnitude at or below NullTolerance counts as zero, so a tiny positive or negative
        ' residue in mR chooses the same layouts as an exact zero.
        If Math.Abs(SWeloads.mR(LineMoment.kNm_m)) > NullTolerance Then
            ' This is the seven-case layout with mR set. Case 1 is Permanent and cases 2 to 7 are
            ' Transient, the Psi pair is cases 5 and 6, and case 7 is last.
            If Me.FEM.maxLF = 7 Then
                loadComb = New FentaVan.Calculation.LoadCombination
                ' There is one term per case, numbered 1 to 7 in order. The factor of each term
                ' must match the text written for the same case in the rule string below.
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, pSFactor.g))   '1,00
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(2, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(3, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(4, ELoadCaseType.Transient, pSFactor.p))   '1,35
                ' Psi is evaluated from s0 at each use. Both terms of the pair and string argument
                ' {4} use the same expression, so they show the same value as long as Psi returns
                ' the same result for the same input.
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(5, ELoadCaseType.Transient, pSFactor.Psi(snowloads.s0(Distributedload.kN_m2))))  'psi_0 * 1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(6, ELoadCaseType.Transient, pSFactor.Psi(snowloads.s0(Distributedload.kN_m2))))  'psi_0 * 1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(7, ELoadCaseType.Transient, pSFactor.p))   '1,35
                ' This is the text form of the same rule: each case appears as factor*L followed
                ' by its number, and the entries are joined with a question mark. Placeholder {4}
                ' appears twice so both cases of the Psi pair show one factor, while {1} to {3}
                ' each carry p. The text is built separately from loadComb, so a factor changed in
                ' one must be changed in the other. Example with factor texts G, P and S:
                ' G*L1?P*L2?P*L3?P*L4?S*L5?S*L6?P*L7.
                loadCombiRuleTree = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{4}*L5?{4}*L6?{5}*L7",
                                                                                pSFactor.g.ToString(nf),
                                                                                pSFactor.p.ToString(nf),
                                                                                pSFactor.p.ToString(nf),
                                                                                pSFactor.p.ToString(nf),
                                                                                pSFactor.Psi(snowloads.s0(Distributedload.kN_m2)).ToString(nf),
                                                                                pSFactor.p.ToString(nf)),
                                                                                loadComb)
                ' Rule one of four in this layout: g on the permanent case and the Psi value on
                ' cases 5 and 6.
                col_LoadCombRules.CombinationRules.Add(loadCombiRuleTree)

                '2nd Combination
                loadComb = New FentaVan.Calculation.LoadCombination
                ' Second pattern: the pair 5 and 6 gets p, while cases 2 to 4 and case 7 drop to
                ' 0.5.
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, pSFactor.g))   '1,00
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(2, ELoadCaseType.Transient, 0.5)) '0,5
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(3, ELoadCaseType.Transient, 0.5)) '0,5
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(4, ELoadCaseType.Transient, 0.5)) '0,5
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(5, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(6, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(7, ELoadCaseType.Transient, 0.5)) '0,5
                ' The arguments follow the terms: {4} is p for the pair 5 and 6, and {1} to {3}
                ' and {5} are the 0.5 text.
                loadCombiRuleTree = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{4}*L5?{4}*L6?{5}*L7",
                                                                                pSFactor.g.ToString(nf),
                                                                                CDbl(0.5).ToString(nf),
                                                                                CDbl(0.5).ToString(nf),
                                                                                CDbl(0.5).ToString(nf),
                                                                                pSFactor.p.ToString(nf),
                                                                                CDbl(0.5).ToString(nf)),
                                                                                loadComb)
                ' Rule two of four for the seven-case layout with mR set.
                col_LoadCombRules.CombinationRules.Add(loadCombiRuleTree)

                '3rd Combination
                loadComb = New FentaVan.Calculation.LoadCombination
                ' The third rule repeats the first with a literal 1 on the permanent case in place
                ' of g. The string uses CDbl(1) so its text follows the same value.
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1))           '1,00
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(2, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(3, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(4, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(5, ELoadCaseType.Transient, pSFactor.Psi(snowloads.s0(Distributedload.kN_m2))))  'psi_0 * 1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(6, ELoadCaseType.Transient, pSFactor.Psi(snowloads.s0(Distributedload.kN_m2))))  'psi_0 * 1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(7, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadCombiRuleTree = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{4}*L5?{4}*L6?{5}*L7",
                                                                                CDbl(1).ToString(nf),
                                                                                pSFactor.p.ToString(nf),
                                                                                pSFactor.p.ToString(nf),
                                                                                pSFactor.p.ToString(nf),
                                                                                pSFactor.Psi(snowloads.s0(Distributedload.kN_m2)).ToString(nf),
                                                                                pSFactor.p.ToString(nf)),
                                                                                loadComb)
                ' Rule three of four.
                col_LoadCombRules.CombinationRules.Add(loadCombiRuleTree)

                '4th Combination
                loadComb = New FentaVan.Calculation.LoadCombination
                ' The fourth rule repeats the second with 1 on the permanent case instead of g.
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1))   '1,00
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(2, ELoadCaseType.Transient, 0.5)) '0,5
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(3, ELoadCaseType.Transient, 0.5)) '0,5
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(4, ELoadCaseType.Transient, 0.5)) '0,5
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(5, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(6, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(7, ELoadCaseType.Transient, 0.5)) '0,5
                loadCombiRuleTree = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{4}*L5?{4}*L6?{5}*L7",
                                                                                CDbl(1).ToString(nf),
                                                                                CDbl(0.5).ToString(nf),
                                                                                CDbl(0.5).ToString(nf),
                                                                                CDbl(0.5).ToString(nf),
                                                                                pSFactor.p.ToString(nf),
                                                                                CDbl(0.5).ToString(nf)),
                                                                                loadComb)
                ' This completes the four rules for seven cases with mR set.
                col_LoadCombRules.CombinationRules.Add(loadCombiRuleTree)

            ElseIf Me.FEM.maxLF = 8 Then


                'Combination 1
                loadComb = New FentaVan.Calculation.LoadCombination
                ' This is the eight-case layout with mR set. The same four patterns apply, shifted
                ' by one: cases 2 to 5 take p, the Psi pair moves to cases 6 and 7, and case 8 is
                ' last.
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, pSFactor.g))   '1,00
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(2, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(3, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(4, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(5, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(6, ELoadCaseType.Transient, pSFactor.Psi(snowloads.s0(Distributedload.kN_m2))))  'psi_0 * 1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(7, ELoadCaseType.Transient, pSFactor.Psi(snowloads.s0(Distributedload.kN_m2))))  'psi_0 * 1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(8, ELoadCaseType.Transient, pSFactor.p))   '1,35
                ' Six arguments cover eight cases because {3} is written for both L4 and L5 and
                ' {4} for both L6 and L7. Case 5 therefore shows the same factor text as case 4 in
                ' every rule of this layout.
                loadCombiRuleTree = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{3}*L5?{4}*L6?{4}*L7?{5}*L8",
                                                                                pSFactor.g.ToString(nf),
                                                                                pSFactor.p.ToString(nf),
                                                                                pSFactor.p.ToString(nf),
                                                                                pSFactor.p.ToString(nf),
                                                                                pSFactor.Psi(snowloads.s0(Distributedload.kN_m2)).ToString(nf),
                                                                                pSFactor.p.ToString(nf)),
                                                                                loadComb)
                ' Rule one of four for eight cases.
                col_LoadCombRules.CombinationRules.Add(loadCombiRuleTree)

                'Combination 2
                loadComb = New FentaVan.Calculation.LoadCombination
                ' Second pattern for eight cases: 0.5 on cases 2 to 5 and on case 8, and p on the
                ' pair 6 and 7.
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, pSFactor.g))   '1,00
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(2, ELoadCaseType.Transient, 0.5)) '0,5
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(3, ELoadCaseType.Transient, 0.5)) '0,5
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(4, ELoadCaseType.Transient, 0.5)) '0,5
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(5, ELoadCaseType.Transient, 0.5)) '0,5
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(6, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(7, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(8, ELoadCaseType.Transient, 0.5)) '0,5
                loadCombiRuleTree = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{3}*L5?{4}*L6?{4}*L7?{5}*L8",
                                                                                pSFactor.g.ToString(nf),
                                                                                CDbl(0.5).ToString(nf),
                                                                                CDbl(0.5).ToString(nf),
                                                                                CDbl(0.5).ToString(nf),
                                                                                pSFactor.p.ToString(nf),
                                                                                CDbl(0.5).ToString(nf)),
                                                                                loadComb)
                ' Rule two of four for eight cases.
                col_LoadCombRules.CombinationRules.Add(loadCombiRuleTree)

                'Combination 3
                loadComb = New FentaVan.Calculation.LoadCombination
                ' The third rule is the same as rule one, but with a literal 1 on case 1.
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1))           '1,00
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(2, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(3, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(4, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(5, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(6, ELoadCaseType.Transient, pSFactor.Psi(snowloads.s0(Distributedload.kN_m2))))  'psi_0 * 1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(7, ELoadCaseType.Transient, pSFactor.Psi(snowloads.s0(Distributedload.kN_m2))))  'psi_0 * 1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(8, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadCombiRuleTree = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{3}*L5?{4}*L6?{4}*L7?{5}*L8",
                                                                                CDbl(1).ToString(nf),
                                                                                pSFactor.p.ToString(nf),
                                                                                pSFactor.p.ToString(nf),
                                                                                pSFactor.p.ToString(nf),
                                                                                pSFactor.Psi(snowloads.s0(Distributedload.kN_m2)).ToString(nf),
                                                                                pSFactor.p.ToString(nf)),
                                                                                loadComb)
                ' Rule three of four for eight cases.
                col_LoadCombRules.CombinationRules.Add(loadCombiRuleTree)

                'Combination 4
                loadComb = New FentaVan.Calculation.LoadCombination
                ' The fourth rule is the same as rule two, but with 1 on case 1.
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1))   '1,00
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(2, ELoadCaseType.Transient, 0.5)) '0,5
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(3, ELoadCaseType.Transient, 0.5)) '0,5
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(4, ELoadCaseType.Transient, 0.5)) '0,5
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(5, ELoadCaseType.Transient, 0.5)) '0,5
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(6, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(7, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(8, ELoadCaseType.Transient, 0.5)) '0,5
                loadCombiRuleTree = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{3}*L5?{4}*L6?{4}*L7?{5}*L8",
                                                                                CDbl(1).ToString(nf),
                                                                                CDbl(0.5).ToString(nf),
                                                                                CDbl(0.5).ToString(nf),
                                                                                CDbl(0.5).ToString(nf),
                                                                                pSFactor.p.ToString(nf),
                                                                                CDbl(0.5).ToString(nf)),
                                                                                loadComb)
                ' This completes the four rules for eight cases.
                col_LoadCombRules.CombinationRules.Add(loadCombiRuleTree)

            End If

        Else
            ' This is the six-case layout without mR. Cases 2 and 3 take p, the Psi pair is cases
            ' 4 and 5, and case 6 is last. This gives one transient case fewer ahead of the pair
            ' than the seven-case layout with mR set.
            If Me.FEM.maxLF = 6 Then                                            'Combination 1

                loadComb = New FentaVan.Calculation.LoadCombination
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, pSFactor.g))   '1,00
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(2, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(3, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(4, ELoadCaseType.Transient, pSFactor.Psi(snowloads.s0(Distributedload.kN_m2))))  'psi_0 * 1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(5, ELoadCaseType.Transient, pSFactor.Psi(snowloads.s0(Distributedload.kN_m2))))  'psi_0 * 1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(6, ELoadCaseType.Transient, pSFactor.p))   '1,35
                ' The {0:0.00} spec has no effect because argument {0} is already a string from
                ' ToString(nf), and String.Format ignores a format spec for a string argument.
                ' Example with texts G, P and S: G*L1?P*L2?P*L3?S*L4?S*L5?P*L6.
                loadCombiRuleTree = New LoadCombinationObjectTree(String.Format("{0:0.00}*L1?{1}*L2?{2}*L3?{3}*L4?{3}*L5?{4}*L6",
                                                                                pSFactor.g.ToString(nf),
                                                                                pSFactor.p.ToString(nf),
                                                                                pSFactor.p.ToString(nf),
                                                                                pSFactor.Psi(snowloads.s0(Distributedload.kN_m2)).ToString(nf),
                                                                                pSFactor.p.ToString(nf)),
                                                                                loadComb)
                ' Rule one of four for six cases.
                col_LoadCombRules.CombinationRules.Add(loadCombiRuleTree)

                '2nd Combination
                loadComb = New FentaVan.Calculation.LoadCombination
                ' Second pattern for six cases: 0.5 on cases 2, 3 and 6, and p on the pair 4 and
                ' 5.
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, pSFactor.g))   '1,00
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(2, ELoadCaseType.Transient, 0.5)) '0,5
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(3, ELoadCaseType.Transient, 0.5)) '0,5
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(4, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(5, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(6, ELoadCaseType.Transient, 0.5)) '0,5
                loadCombiRuleTree = New LoadCombinationObjectTree(String.Format("{0:0.00}*L1?{1}*L2?{2}*L3?{3}*L4?{3}*L5?{4}*L6",
                                                                                pSFactor.g.ToString(nf),
                                                                                CDbl(0.5).ToString(nf),
                                                                                CDbl(0.5).ToString(nf),
                                                                                pSFactor.p.ToString(nf),
                                                                                CDbl(0.5).ToString(nf)),
                                                                                loadComb)
                ' Rule two of four for six cases.
                col_LoadCombRules.CombinationRules.Add(loadCombiRuleTree)

                '3rd Combination
                loadComb = New FentaVan.Calculation.LoadCombination
                ' The third rule is the same as rule one, but with a literal 1 on case 1.
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1))           '1,00
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(2, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(3, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(4, ELoadCaseType.Transient, pSFactor.Psi(snowloads.s0(Distributedload.kN_m2))))  'psi_0 * 1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(5, ELoadCaseType.Transient, pSFactor.Psi(snowloads.s0(Distributedload.kN_m2))))  'psi_0 * 1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(6, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadCombiRuleTree = New LoadCombinationObjectTree(String.Format("{0:0.00}*L1?{1}*L2?{2}*L3?{3}*L4?{3}*L5?{4}*L6",
                                                                                CDbl(1).ToString(nf),
                                                                                pSFactor.p.ToString(nf),
                                                                                pSFactor.p.ToString(nf),
                                                                                pSFactor.Psi(snowloads.s0(Distributedload.kN_m2)).ToString(nf),
                                                                                pSFactor.p.ToString(nf)),
                                                                                loadComb)
                col_LoadCombRules.CombinationRules.Add(loadCombiRuleTree)

                '4th Combination
                loadComb = New FentaVan.Calculation.LoadCombination
                ' The fourth rule is the same as rule two, but with 1 on case 1.
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1))   '1,00
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(2, ELoadCaseType.Transient, 0.5)) '0,5
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(3, ELoadCaseType.Transient, 0.5)) '0,5
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(4, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(5, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(6, ELoadCaseType.Transient, 0.5)) '0,5
                loadCombiRuleTree = New LoadCombinationObjectTree(String.Format("{0:0.00}*L1?{1}*L2?{2}*L3?{3}*L4?{3}*L5?{4}*L6",
                                                                                CDbl(1).ToString(nf),
                                                                                CDbl(0.5).ToString(nf),
                                                                                CDbl(0.5).ToString(nf),
                                                                                pSFactor.p.ToString(nf),
                                                                                CDbl(0.5).ToString(nf)),
                                                                                loadComb)
                ' This completes the four rules for six cases.
                col_LoadCombRules.CombinationRules.Add(loadCombiRuleTree)

            ElseIf Me.FEM.maxLF = 7 Then

                ' This is the seven-case layout without mR. Its terms are the same, case by case,
                ' as in the seven-case layout with mR set: p on cases 2 to 4, Psi on 5 and 6, and
                ' p on 7. Only the way the rule text is written differs.
                loadComb = New FentaVan.Calculation.LoadCombination
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, pSFactor.g))   '1,00
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(2, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(3, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(4, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(5, ELoadCaseType.Transient, pSFactor.Psi(snowloads.s0(Distributedload.kN_m2))))  'psi_0 * 1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(6, ELoadCaseType.Transient, pSFactor.Psi(snowloads.s0(Distributedload.kN_m2))))  'psi_0 * 1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(7, ELoadCaseType.Transient, pSFactor.p))   '1,35
                ' Here {2} stands for both L3 and L4, so five arguments cover seven cases. The
                ' resulting text equals the string of the seven-case layout with mR set, because
                ' the 0.00 spec is ignored for string arguments.
                loadCombiRuleTree = New LoadCombinationObjectTree(String.Format("{0:0.00}*L1?{1}*L2?{2}*L3?{2}*L4?{3}*L5?{3}*L6?{4}*L7",
                                                                                pSFactor.g.ToString(nf),
                                                                                pSFactor.p.ToString(nf),
                                                                                pSFactor.p.ToString(nf),
                                                                                pSFactor.Psi(snowloads.s0(Distributedload.kN_m2)).ToString(nf),
                                                                                pSFactor.p.ToString(nf)),
                                                                                loadComb)
                col_LoadCombRules.CombinationRules.Add(loadCombiRuleTree)

                '2nd Combination
                loadComb = New FentaVan.Calculation.LoadCombination
                ' Second pattern: 0.5 on cases 2 to 4 and on case 7, and p on the pair 5 and 6.
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, pSFactor.g))   '1,00
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(2, ELoadCaseType.Transient, 0.5)) '0,5
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(3, ELoadCaseType.Transient, 0.5)) '0,5
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(4, ELoadCaseType.Transient, 0.5)) '0,5
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(5, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(6, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(7, ELoadCaseType.Transient, 0.5)) '0,5
                loadCombiRuleTree = New LoadCombinationObjectTree(String.Format("{0:0.00}*L1?{1}*L2?{2}*L3?{2}*L4?{3}*L5?{3}*L6?{4}*L7",
                                                                                pSFactor.g.ToString(nf),
                                                                                CDbl(0.5).ToString(nf),
                                                                                CDbl(0.5).ToString(nf),
                                                                                pSFactor.p.ToString(nf),
                                                                                CDbl(0.5).ToString(nf)),
                                                                                loadComb)
                col_LoadCombRules.CombinationRules.Add(loadCombiRuleTree)

                '3rd Combination
                loadComb = New FentaVan.Calculation.LoadCombination
                ' The third rule is the same as rule one, but with a literal 1 on case 1.
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1))           '1,00
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(2, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(3, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(4, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(5, ELoadCaseType.Transient, pSFactor.Psi(snowloads.s0(Distributedload.kN_m2))))  'psi_0 * 1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(6, ELoadCaseType.Transient, pSFactor.Psi(snowloads.s0(Distributedload.kN_m2))))  'psi_0 * 1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(7, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadCombiRuleTree = New LoadCombinationObjectTree(String.Format("{0:0.00}*L1?{1}*L2?{2}*L3?{2}*L4?{3}*L5?{3}*L6?{4}*L7",
                                                                                CDbl(1).ToString(nf),
                                                                                pSFactor.p.ToString(nf),
                                                                                pSFactor.p.ToString(nf),
                                                                                pSFactor.Psi(snowloads.s0(Distributedload.kN_m2)).ToString(nf),
                                                                                pSFactor.p.ToString(nf)),
                                                                                loadComb)
                col_LoadCombRules.CombinationRules.Add(loadCombiRuleTree)

                '4th Combination
                loadComb = New FentaVan.Calculation.LoadCombination
                ' The fourth rule is the same as rule two, but with 1 on case 1.
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1))   '1,00
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(2, ELoadCaseType.Transient, 0.5)) '0,5
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(3, ELoadCaseType.Transient, 0.5)) '0,5
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(4, ELoadCaseType.Transient, 0.5)) '0,5
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(5, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(6, ELoadCaseType.Transient, pSFactor.p))   '1,35
                loadComb.SubLoadCaseTerms.Add(loadComb.CreateNewLoadCaseTerm(7, ELoadCaseType.Transient, 0.5)) '0,5
                loadCombiRuleTree = New LoadCombinationObjectTree(String.Format("{0:0.00}*L1?{1}*L2?{2}*L3?{2}*L4?{3}*L5?{3}*L6?{4}*L7",
                                                                                CDbl(1).ToString(nf),
                                                                                CDbl(0.5).ToString(nf),
                                                                                CDbl(0.5).ToString(nf),
                                                                                pSFactor.p.ToString(nf),
                                                                                CDbl(0.5).ToString(nf)),
                                                                                loadComb)
                ' This completes the four rules for seven cases without mR.
                col_LoadCombRules.CombinationRules.Add(loadCombiRuleTree)

            End If
        End If
    End Sub


End Class
