' Extends the Case4 DIN generator with a snow load and two load-train line loads, and replaces the
' load combinations with four SWE combination rules. LoadGen first lets the base class build its
' load cases. It then numbers the three new cases directly after the highest existing one: snow,
' then the train along X, then the train along Y. CombiGen reads the final case count and the
' moment mR to decide which case number holds snow and which hold the trains. It then adds four
' rules to the shared bearing list. LoadGen must therefore run before CombiGen, or the L numbers
' in the rules point at the wrong cases.
Imports SellaVia.FEM
Imports SellaVia.Measurement

Imports SellaVia.Calculation
Imports FentaVan.Calculation
Imports HIT.Project


''' <summary>
''' Members used here but not declared in this class, such as Pos, FEM, Loads, nf and NullTolerance,
''' come from outside it; only LoadGen and CombiGen are overridden.
''' </summary>
<FemGeneration(1, "Case4", "SWE, SWE HIT2")>
Public Class Case4GenSWE
    Inherits Case4GenDIN


    ''' <summary>
    ''' Does no setup of its own; the service container goes unchanged to the DIN base.
    ''' </summary>
    Sub New(ByVal serviceContainer As IServiceProvider)

        MyBase.New(serviceContainer)
    End Sub


    ''' <summary>
    ''' Adds three load cases after those of the base: an area snow load and two line loads from the
    ''' load train, one in X and one in Y.
    ''' </summary>
    Public Overrides Sub LoadGen()

        ' Must come first so the base cases exist before the highest case number is read;
        ' otherwise the new cases could take numbers the base then reuses.
        MyBase.LoadGen()

        ' Load train, snow load and SWE safety factors all come from the position's load
        ' components; their values are read in explicit units below.
        Dim loadTrain As LoadTrain = Pos.Loads.GetComponent(Of LoadTrain)
        Dim sK As SnowLoad = Pos.Loads.GetComponent(Of SnowLoad)

        Dim factors As PartialSafetyFactor_SWE = Pos.Loads.GetComponent(Of PartialSafetyFactor_SWE)

        '*******************************Schnee
        FEM.SetMaxLoadCaseNumber()
        ' The highest case number is refreshed right before use, so the new cases follow directly.
        ' Example: if the base created cases 1 to 4, snow becomes 5, the X train 6 and the Y train
        ' 7.
        Dim aktLF As Integer = FEM.maxLF + 1

        ' Snow intensity is the factor MueSnow times s0 in kN/m². For example, MueSnow 0.8 and s0
        ' 2.0 give 1.6 kN/m² over the area.
        FemModeling.SetAreaLoad(aktLF, factors.MueSnow * sK.s0(Distributedload.kN_m2), "Schneelast", "p")
        
        Dim slabGeo As Case2SlabGeometrie = Pos.Geometry.GetComponent(Of Case2SlabGeometrie)
        ' Node nKy*(nKx-1)+1 is compared with node 1 as the first node of the last column,
        ' assuming nKy nodes per column. With nKx = 5 and nKy = 4 that is node 17, and the X
        ' difference between the two nodes is the slab's extent in X.
        Dim lengthKy As Double = FEM.Knoten(FEM.nKy * (FEM.nKx - 1) + 1).X - FEM.Knoten(1).X
        ' The X train spans from node 1's X over the full X extent. It gets the train offset a as
        ' its other position value and q in kN/m as intensity.
        FemModeling.SetFreeLineLoad(aktLF + 1, "X", FEM.Knoten(1).X, loadTrain.a(Linear.m), lengthKy, loadTrain.q(Lineload.kN_m), False, "Lastzug", "LT")
        ' The Y extent runs from the first node of the last column up to the last node nK. With
        ' the 5 by 4 grid, that is node 17 to node 20.
        Dim lengthKx As Double = FEM.Knoten(FEM.nK).Y - FEM.Knoten(FEM.nKy * (FEM.nKx - 1) + 1).Y
        ' The position value lengthKy - a is measured from zero, not from Knoten(1).X. With
        ' lengthKy 10 m and a 1.5 m it is 8.5, which matches the coordinate only when node 1 lies
        ' at X = 0.
        FemModeling.SetFreeLineLoad(aktLF + 2, "Y", lengthKy - loadTrain.a(Linear.m), FEM.Knoten(FEM.nKy * (FEM.nKx - 1) + 1).Y, lengthKx, loadTrain.q(Lineload.kN_m), False, "Lastzug", "LT")

    End Sub

    ''' <summary>
    ''' Builds four combination rules (901, 888, 902, 943) and appends them to the bearing list. The
    ''' term layout depends on which case number holds snow and which two hold the trains. In every
    ''' layout, case 1 is permanent, the next cases are variable, then comes snow, and the last two
    ''' are the trains.
    ''' </summary>
    Public Overrides Sub CombiGen()

        ' Psi is evaluated from the snow value s0, so the snow combination factor can change with
        ' the snow load itself.
        Dim factors As PartialSafetyFactor_SWE = Pos.Loads.GetComponent(Of PartialSafetyFactor_SWE)
        Dim sK As SnowLoad = Pos.Loads.GetComponent(Of SnowLoad)

        Dim LastKombi As FentaVan.Calculation.ILoadCombination
        Dim lc As SellaVia.Calculation.LoadCombination
        ' Rules are appended to the list held by GetInstance, and nothing in this method clears it
        ' first.
        Dim BearingList = FemBearingList.GetInstance


        ' A moment mR above NullTolerance shifts the expected case counts to 7 or 8. If mR is
        ' nonzero and the count is neither 7 nor 8, no rule is added at all.
        If Math.Abs(Loads.mR(LineMoment.kNm_m)) > NullTolerance Then
            ' Seven cases: L2 to L4 are variable, L5 is snow, and L6 and L7 are the X and Y trains
            ' created in LoadGen.
            If Me.FEM.maxLF = 7 Then
                '901 Ständige Last = ständige + veränderliche Last
                LastKombi = New FentaVan.Calculation.LoadCombination
                ' The permanent case takes g in 901 and 902, but 1.0 in 888 and 943; that is the
                ' only difference within each pair.
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentEG, factors.g))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(2, ELoadCaseType.TransientER, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(3, ELoadCaseType.TransientER, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(4, ELoadCaseType.TransientER, factors.p))
                ' In 901 and 888, snow is the accompanying action and is scaled by Psi(s0), while
                ' the variable cases take the full factor p.
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(5, ELoadCaseType.TransientER, factors.Psi(sK.s0(Distributedload.kN_m2))))
                ' The trains are typed TransientEX, unlike the other variable cases, which are
                ' TransientER. In the string they are written as one group, (L6|L7), sharing a
                ' single factor.
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(6, ELoadCaseType.TransientEX, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(7, ELoadCaseType.TransientEX, factors.p))

                ' The string must repeat every factor and case number of the term list in the same
                ' order. Example: if g were 1.35, p 1.5 and Psi 0.7, term 1 gets 1.35 and the
                ' string opens with 1.35 formatted by nf and *L1.
                lc = New LoadCombinationObjectTree($"{factors.g.ToString(nf)}*L1?{factors.p.ToString(nf)}*L2?{factors.p.ToString(nf)}*L3?{factors.p.ToString(nf)}*L4?{factors.Psi(sK.s0(Distributedload.kN_m2)).ToString(nf)}*L5+{factors.p.ToString(nf)}*(L6|L7)", LastKombi)
                ' Each rule pairs the readable string with its term list; both are stored
                ' together.
                BearingList.CombinationRules.Add(lc)
                '888 Ständige Last = Ständige Ungünstig
                LastKombi = New FentaVan.Calculation.LoadCombination
                ' Same terms as 901 except that the permanent factor is fixed at 1.0.
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentEG, 1.0))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(2, ELoadCaseType.TransientER, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(3, ELoadCaseType.TransientER, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(4, ELoadCaseType.TransientER, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(5, ELoadCaseType.TransientER, factors.Psi(sK.s0(Distributedload.kN_m2))))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(6, ELoadCaseType.TransientEX, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(7, ELoadCaseType.TransientEX, factors.p))

                ' The literal 1.0 goes through nf like the other factors, so it is formatted the
                ' same way as g in 901.
                lc = New LoadCombinationObjectTree($"{1.0.ToString(nf)}*L1?{factors.p.ToString(nf)}*L2?{factors.p.ToString(nf)}*L3?{factors.p.ToString(nf)}*L4?{factors.Psi(sK.s0(Distributedload.kN_m2)).ToString(nf)}*L5+{factors.p.ToString(nf)}*(L6|L7)", LastKombi)
                BearingList.CombinationRules.Add(lc)
                '902 Ständige Last = Ständige + veränderliche Last statt			
                '    QgründJ1J3J4J5 With 50% Traglast Lastzug wechselseitig	
                LastKombi = New FentaVan.Calculation.LoadCombination
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentEG, factors.g))
                ' In 902 and 943 the variable cases and both trains drop to 0.5, while snow
                ' becomes the leading action with the full factor p.
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(2, ELoadCaseType.TransientER, 0.5))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(3, ELoadCaseType.TransientER, 0.5))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(4, ELoadCaseType.TransientER, 0.5))
                ' Snow takes p here instead of Psi(s0); this swap is what distinguishes 902 and
                ' 943 from 901 and 888.
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(5, ELoadCaseType.TransientER, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(6, ELoadCaseType.TransientEX, 0.5))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(7, ELoadCaseType.TransientEX, 0.5))

                ' The 0.5 literals appear both in the terms and in the string, so a change to one
                ' must be made in both.
                lc = New LoadCombinationObjectTree($"{factors.g.ToString(nf)}*L1?{0.5.ToString(nf)}*L2?{0.5.ToString(nf)}*L3?{0.5.ToString(nf)}*L4?{factors.p.ToString(nf)}*L5+{0.5.ToString(nf)}*(L6|L7)", LastKombi)
                BearingList.CombinationRules.Add(lc)
                '943 Ständige Last = Ständige Ungünstig
                '    QgründJ1J3J4J5 With 50% Traglast Lastzug	
                LastKombi = New FentaVan.Calculation.LoadCombination
                ' Pairs with 902, as 888 pairs with 901: the permanent factor is 1.0 and all other
                ' terms match 902.
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentEG, 1.0))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(2, ELoadCaseType.TransientER, 0.5))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(3, ELoadCaseType.TransientER, 0.5))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(4, ELoadCaseType.TransientER, 0.5))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(5, ELoadCaseType.TransientER, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(6, ELoadCaseType.TransientEX, 0.5))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(7, ELoadCaseType.TransientEX, 0.5))
                ' Last rule of the seven-case layout; after it the branch ends.
                lc = New LoadCombinationObjectTree($"{1.0.ToString(nf)}*L1?{0.5.ToString(nf)}*L2?{0.5.ToString(nf)}*L3?{0.5.ToString(nf)}*L4?{factors.p.ToString(nf)}*L5+{0.5.ToString(nf)}*(L6|L7)", LastKombi)
                BearingList.CombinationRules.Add(lc)
            ElseIf Me.FEM.maxLF = 8 Then
                '901 Ständige Last = ständige + veränderliche Last
                LastKombi = New FentaVan.Calculation.LoadCombination
                ' Eight cases: one more variable case before snow, so L2 to L5 are variable, snow
                ' is L6 and the trains are L7 and L8.
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentEG, factors.g))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(2, ELoadCaseType.TransientER, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(3, ELoadCaseType.TransientER, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(4, ELoadCaseType.TransientER, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(5, ELoadCaseType.TransientER, factors.p))
                ' Snow sits at case 6 in this layout, still scaled by Psi(s0).
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(6, ELoadCaseType.TransientER, factors.Psi(sK.s0(Distributedload.kN_m2))))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(7, ELoadCaseType.TransientEX, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(8, ELoadCaseType.TransientEX, factors.p))

                ' The string gains an L5 entry and moves snow to L6 and the trains to (L7|L8),
                ' matching the term list above.
                lc = New LoadCombinationObjectTree($"{factors.g.ToString(nf)}*L1?{factors.p.ToString(nf)}*L2?{factors.p.ToString(nf)}*L3?{factors.p.ToString(nf)}*L4?{factors.p.ToString(nf)}*L5?{factors.Psi(sK.s0(Distributedload.kN_m2)).ToString(nf)}*L6+{factors.p.ToString(nf)}*(L7|L8)", LastKombi)
                BearingList.CombinationRules.Add(lc)
                '888 Ständige Last = Ständige Ungünstig
                LastKombi = New FentaVan.Calculation.LoadCombination
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentEG, 1.0))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(2, ELoadCaseType.TransientER, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(3, ELoadCaseType.TransientER, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(4, ELoadCaseType.TransientER, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(5, ELoadCaseType.TransientER, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(6, ELoadCaseType.TransientER, factors.Psi(sK.s0(Distributedload.kN_m2))))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(7, ELoadCaseType.TransientEX, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(8, ELoadCaseType.TransientEX, factors.p))

                lc = New LoadCombinationObjectTree($"{1.0.ToString(nf)}*L1?{factors.p.ToString(nf)}*L2?{factors.p.ToString(nf)}*L3?{factors.p.ToString(nf)}*L4?{factors.p.ToString(nf)}*L5?{factors.Psi(sK.s0(Distributedload.kN_m2)).ToString(nf)}*L6+{factors.p.ToString(nf)}*(L7|L8)", LastKombi)
                ' Same structure as the seven-case 888, with every case number after L4 shifted up
                ' by one.
                BearingList.CombinationRules.Add(lc)
                '902 Ständige Last = Ständige + veränderliche Last statt			
                '    QgründJ1J3J4J5 With 50% Traglast Lastzug	
                LastKombi = New FentaVan.Calculation.LoadCombination
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentEG, factors.g))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(2, ELoadCaseType.TransientER, 0.5))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(3, ELoadCaseType.TransientER, 0.5))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(4, ELoadCaseType.TransientER, 0.5))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(5, ELoadCaseType.TransientER, 0.5))
                ' With eight cases the full factor p in 902 lands on case 6, the snow case.
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(6, ELoadCaseType.TransientER, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(7, ELoadCaseType.TransientEX, 0.5))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(8, ELoadCaseType.TransientEX, 0.5))

                lc = New LoadCombinationObjectTree($"{factors.g.ToString(nf)}*L1?{0.5.ToString(nf)}*L2?{0.5.ToString(nf)}*L3?{0.5.ToString(nf)}*L4?{0.5.ToString(nf)}*L5?{factors.p.ToString(nf)}*L6+{0.5.ToString(nf)}*(L7|L8)", LastKombi)
                ' The trains here are L7 and L8 at 0.5.
                BearingList.CombinationRules.Add(lc)
                '943 Ständige Last = Ständige Ungünstig
                '    QgründJ1J3J4J5 With 50% Traglast Lastzug	
                LastKombi = New FentaVan.Calculation.LoadCombination
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentEG, 1.0))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(2, ELoadCaseType.TransientER, 0.5))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(3, ELoadCaseType.TransientER, 0.5))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(4, ELoadCaseType.TransientER, 0.5))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(5, ELoadCaseType.TransientER, 0.5))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(6, ELoadCaseType.TransientER, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(7, ELoadCaseType.TransientEX, 0.5))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(8, ELoadCaseType.TransientEX, 0.5))

                ' Last rule when mR is nonzero; the branch covers exactly the counts 7 and 8.
                lc = New LoadCombinationObjectTree($"{1.0.ToString(nf)}*L1?{0.5.ToString(nf)}*L2?{0.5.ToString(nf)}*L3?{0.5.ToString(nf)}*L4?{0.5.ToString(nf)}*L5?{factors.p.ToString(nf)}*L6+{0.5.ToString(nf)}*(L7|L8)", LastKombi)
                BearingList.CombinationRules.Add(lc)
            End If
        Else
            ' No moment and six cases: only L2 and L3 are variable, snow is L4, and the trains are
            ' L5 and L6.
            If Me.FEM.maxLF = 6 Then
                '901 Ständige Last = ständige + veränderliche Last
                LastKombi = New FentaVan.Calculation.LoadCombination
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentEG, factors.g))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(2, ELoadCaseType.TransientER, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(3, ELoadCaseType.TransientER, factors.p))
                ' Snow at case 4, scaled by Psi(s0) as the accompanying action.
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(4, ELoadCaseType.TransientER, factors.Psi(sK.s0(Distributedload.kN_m2))))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(5, ELoadCaseType.TransientEX, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(6, ELoadCaseType.TransientEX, factors.p))

                ' The string lists L1 to L4 with their factors, then p on the group (L5|L6).
                lc = New LoadCombinationObjectTree($"{factors.g.ToString(nf)}*L1?{factors.p.ToString(nf)}*L2?{factors.p.ToString(nf)}*L3?{factors.Psi(sK.s0(Distributedload.kN_m2)).ToString(nf)}*L4+{factors.p.ToString(nf)}*(L5|L6)", LastKombi)
                BearingList.CombinationRules.Add(lc)
                '888 Ständige Last = Ständige Ungünstig
                LastKombi = New FentaVan.Calculation.LoadCombination
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentEG, 1.0))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(2, ELoadCaseType.TransientER, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(3, ELoadCaseType.TransientER, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(4, ELoadCaseType.TransientER, factors.Psi(sK.s0(Distributedload.kN_m2))))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(5, ELoadCaseType.TransientEX, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(6, ELoadCaseType.TransientEX, factors.p))

                lc = New LoadCombinationObjectTree($"{1.0.ToString(nf)}*L1?{factors.p.ToString(nf)}*L2?{factors.p.ToString(nf)}*L3?{factors.Psi(sK.s0(Distributedload.kN_m2)).ToString(nf)}*L4+{factors.p.ToString(nf)}*(L5|L6)", LastKombi)
                BearingList.CombinationRules.Add(lc)
                '902 Ständige Last = Ständige + veränderliche Last statt			
                '    QgründJ1J3J4J5 With 50% Traglast Lastzug	
                LastKombi = New FentaVan.Calculation.LoadCombination
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentEG, factors.g))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(2, ELoadCaseType.TransientER, 0.5))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(3, ELoadCaseType.TransientER, 0.5))
                ' In the six-case 902, the full factor p moves to case 4, the snow case.
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(4, ELoadCaseType.TransientER, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(5, ELoadCaseType.TransientEX, 0.5))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(6, ELoadCaseType.TransientEX, 0.5))

                ' Both trains take 0.5 here, matching terms 5 and 6.
                lc = New LoadCombinationObjectTree($"{factors.g.ToString(nf)}*L1?{0.5.ToString(nf)}*L2?{0.5.ToString(nf)}*L3?{factors.p.ToString(nf)}*L4+{0.5.ToString(nf)}*(L5|L6)", LastKombi)
                BearingList.CombinationRules.Add(lc)
                '943 Ständige Last = Ständige Ungünstig
                '    QgründJ1J3J4J5 With 50% Traglast Lastzug	
                LastKombi = New FentaVan.Calculation.LoadCombination
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentEG, 1.0))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(2, ELoadCaseType.TransientER, 0.5))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(3, ELoadCaseType.TransientER, 0.5))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(4, ELoadCaseType.TransientER, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(5, ELoadCaseType.TransientEX, 0.5))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(6, ELoadCaseType.TransientEX, 0.5))

                ' Six-case 943: permanent 1.0, L2 and L3 at 0.5, snow at p, trains at 0.5.
                lc = New LoadCombinationObjectTree($"{1.0.ToString(nf)}*L1?{0.5.ToString(nf)}*L2?{0.5.ToString(nf)}*L3?{factors.p.ToString(nf)}*L4+{0.5.ToString(nf)}*(L5|L6)", LastKombi)
                BearingList.CombinationRules.Add(lc)
            Else
                '901 Ständige Last = ständige + veränderliche Last
                LastKombi = New FentaVan.Calculation.LoadCombination
                ' Any count other than 6 without a moment lands here and uses the seven-case
                ' layout. It is identical to the mR-nonzero seven-case branch: snow at L5, trains
                ' at L6 and L7.
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentEG, factors.g))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(2, ELoadCaseType.TransientER, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(3, ELoadCaseType.TransientER, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(4, ELoadCaseType.TransientER, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(5, ELoadCaseType.TransientER, factors.Psi(sK.s0(Distributedload.kN_m2))))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(6, ELoadCaseType.TransientEX, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(7, ELoadCaseType.TransientEX, factors.p))

                ' Same string as in the seven-case branch above; the two must stay in step if
                ' factors change.
                lc = New LoadCombinationObjectTree($"{factors.g.ToString(nf)}*L1?{factors.p.ToString(nf)}*L2?{factors.p.ToString(nf)}*L3?{factors.p.ToString(nf)}*L4?{factors.Psi(sK.s0(Distributedload.kN_m2)).ToString(nf)}*L5+{factors.p.ToString(nf)}*(L6|L7)", LastKombi)
                BearingList.CombinationRules.Add(lc)
                '888 Ständige Last = Ständige Ungünstig
                LastKombi = New FentaVan.Calculation.LoadCombination
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentEG, 1.0))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(2, ELoadCaseType.TransientER, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(3, ELoadCaseType.TransientER, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(4, ELoadCaseType.TransientER, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(5, ELoadCaseType.TransientER, factors.Psi(sK.s0(Distributedload.kN_m2))))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(6, ELoadCaseType.TransientEX, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(7, ELoadCaseType.TransientEX, factors.p))

                lc = New LoadCombinationObjectTree($"{1.0.ToString(nf)}*L1?{factors.p.ToString(nf)}*L2?{factors.p.ToString(nf)}*L3?{factors.p.ToString(nf)}*L4?{factors.Psi(sK.s0(Distributedload.kN_m2)).ToString(nf)}*L5+{factors.p.ToString(nf)}*(L6|L7)", LastKombi)
                ' Same permanent-factor-1.0 counterpart of 901 as before, for the seven-case
                ' layout.
                BearingList.CombinationRules.Add(lc)
                '902 Ständige Last = Ständige + veränderliche Last statt			
                '    QgründJ1J3J4J5 With 50% Traglast Lastzug	
                LastKombi = New FentaVan.Calculation.LoadCombination
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentEG, factors.g))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(2, ELoadCaseType.TransientER, 0.5))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(3, ELoadCaseType.TransientER, 0.5))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(4, ELoadCaseType.TransientER, 0.5))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(5, ELoadCaseType.TransientER, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(6, ELoadCaseType.TransientEX, 0.5))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(7, ELoadCaseType.TransientEX, 0.5))

                lc = New LoadCombinationObjectTree($"{factors.g.ToString(nf)}*L1?{0.5.ToString(nf)}*L2?{0.5.ToString(nf)}*L3?{0.5.ToString(nf)}*L4?{factors.p.ToString(nf)}*L5+{0.5.ToString(nf)}*(L6|L7)", LastKombi)
                ' 902 for the seven-case fallback: snow L5 at p, everything variable at 0.5.
                BearingList.CombinationRules.Add(lc)
                '943 Ständige Last = Ständige Ungünstig
                '    QgründJ1J3J4J5 With 50% Traglast Lastzug	
                LastKombi = New FentaVan.Calculation.LoadCombination
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentEG, 1.0))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(2, ELoadCaseType.TransientER, 0.5))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(3, ELoadCaseType.TransientER, 0.5))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(4, ELoadCaseType.TransientER, 0.5))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(5, ELoadCaseType.TransientER, factors.p))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(6, ELoadCaseType.TransientEX, 0.5))
                LastKombi.SubLoadCaseTerms.Add(LastKombi.CreateNewLoadCaseTerm(7, ELoadCaseType.TransientEX, 0.5))

                lc = New LoadCombinationObjectTree($"{1.0.ToString(nf)}*L1?{0.5.ToString(nf)}*L2?{0.5.ToString(nf)}*L3?{0.5.ToString(nf)}*L4?{factors.p.ToString(nf)}*L5+{0.5.ToString(nf)}*(L6|L7)", LastKombi)
                ' Final rule: four rules in total have been appended in whichever branch ran.
                BearingList.CombinationRules.Add(lc)
            End If
        End If


    End Sub

End Class
