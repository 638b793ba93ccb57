' Adds a snow load case and a line-train load case on top of the load cases the inherited DIN
' generator creates, then builds the factored load combinations for them. LoadGen first lets the
' base class create its cases. It then refreshes FEM.maxLF and places the snow area load and the
' line load in the next two case numbers. CombiGen later branches on whether the moment mR exceeds
' NullTolerance and on FEM.maxLF. For each handled count it appends five rules to the bearing
' list: two where another action leads, two where snow leads, and one stability rule. Each rule
' pairs a LoadCombination term tree with a text label whose factors must match the terms one by
' one.
Imports HIT.FEM
Imports SellaVia.Calculation
Imports SellaVia.FEM
Imports SellaVia.Measurement
Imports HIT.Project
Imports FentaVan.Calculation

Namespace Global.HIT.FEM

''' <summary>
''' Derives from the DIN Case2 generator and overrides only the load generation and combination
''' steps, carrying the attribute arguments 1, "Case2" and "SWE, SWE HIT2".
''' </summary>
<FemGeneration(1, "Case2", "SWE, SWE HIT2")>
Public Class Case2GenSWE
    Inherits Case2GenDIN

    ''' <summary>
    ''' Keeps no state of its own: the service provider goes unchanged to Case2GenDIN, and every
    ''' value LoadGen and CombiGen use is read from Pos and FEM at call time.
    ''' </summary>
    Sub New(serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    Public Overrides Sub LoadGen()
        ' Must stay first, because it creates the base load cases that SetMaxLoadCaseNumber counts
        ' below. Moving it after the count would number the snow and train cases without regard to
        ' the cases the base adds.
        MyBase.LoadGen()

        '=======================================
        '====== Zuordnung der Lastfall-Nr.======
        ' 1 = Gk + Ae
        ' 2 = Qk,1 (In balkenrichtung)
        ' 3 = Qk,2 (Quer zur Balkenrichtung)
        ' 4 = Schnee
        ' 5 = Zug Belastung
        '.....................................

        ' --------------------------
        ' ------ Schnee Last ------
        Dim loads As HIT.Project.LoadsCase2To3 = Pos.Loads.GetComponent(Of HIT.Project.LoadsCase2To3)()
        ' The snow, train and slab geometry components are looked up by type on the position's
        ' load and geometry lists. The snow and train data feed the two new cases, and SlabGeo.B
        ' is passed into the line-load call.
        Dim snowload As HIT.Project.SnowLoad = Pos.Loads.GetComponent(Of HIT.Project.SnowLoad)()
        Dim TrainLoad As HIT.Project.LoadTrain = Pos.Loads.GetComponent(Of HIT.Project.LoadTrain)
        Dim SlabGeo As HIT.Project.Case2SlabGeometrie = Pos.Geometry.GetComponent(Of HIT.Project.Case2SlabGeometrie)
        ' FEM.maxLF is read on the next line, so this call has to come first to make it reflect
        ' the cases created so far.
        FEM.SetMaxLoadCaseNumber()
        ' New cases go after the current highest number. With maxLF = 3, snow becomes case 4 and
        ' the train load becomes case 5, matching the numbering listed above.
        Dim MaxLoadFall As Integer = FEM.maxLF + 1
        ' Supplies MueSnow, the factor applied to the characteristic snow load before it is placed
        ' on the model.
        Dim PSFSWE As HIT.Project.PartialSafetyFactor_SWE = Pos.Loads.GetComponent(Of HIT.Project.PartialSafetyFactor_SWE)()

        ' The area load is s0 in kN/m² multiplied by MueSnow. For example, MueSnow 0.8 and s0 2.0
        ' kN/m² give 1.6 kN/m² on case MaxLoadFall.
        FemModeling.SetAreaLoad(MaxLoadFall, PSFSWE.MueSnow * snowload.s0(Distributedload.kN_m2), "Schneelast", "p")
        ' Goes into case MaxLoadFall + 1, one above the snow case, as a free line load in X. It is
        ' built from TrainLoad.a and SlabGeo.B read in metres and the intensity q read in kN/m.
        FemModeling.SetFreeLineLoad(MaxLoadFall + 1, "X", 0, TrainLoad.a(Linear.m), SlabGeo.B(Linear.m), TrainLoad.q(Lineload.kN_m), False, "Lastzug", "LT")
    End Sub

    ''' <summary>
    ''' Builds its rules itself and does not call the base CombiGen. It picks one of four rule sets
    ''' from two inputs: whether mR is nonzero beyond NullTolerance, and the value of FEM.maxLF. In
    ''' every set the snow case is maxLF − 1 and the last case is maxLF, so the snow term's position
    ''' shifts with the count.
    ''' </summary>
    Public Overrides Sub CombiGen()
        ' psf provides the self-weight factor g, the action factor p and the snow-dependent Psi
        ' factor used in every rule below.
        Dim psf As HIT.Project.PartialSafetyFactor_SWE = Pos.Loads.GetComponent(Of HIT.Project.PartialSafetyFactor_SWE)()
        Dim loads As HIT.Project.LoadsCase2To3 = Pos.Loads.GetComponent(Of HIT.Project.LoadsCase2To3)()
        ' Read only to pass the characteristic snow load s0 into psf.Psi, so the accompanying snow
        ' factor depends on the snow load value.
        Dim snowload As HIT.Project.SnowLoad = Pos.Loads.GetComponent(Of HIT.Project.SnowLoad)()

        Dim LastkombineationsRegel As LoadCombinationObjectTree
        ' Rules are appended to the CombinationRules of the list GetInstance returns. Nothing in
        ' this method clears that list, so if GetInstance returns the same list each time, a
        ' second call adds a second set.
        Dim bearingList = SellaVia.FEM.FemBearingList.GetInstance()
        Dim combinationtree As ILoadCombination
        ' The absolute value lets a negative moment count as well. A moment within NullTolerance
        ' of zero, including exactly 0, takes the Else branch.
        If Math.Abs(loads.mR(LineMoment.kNm_m)) > NullTolerance Then
            ' With a moment, only maxLF 5 and 6 are handled. For 5, case 4 is snow and case 5 is
            ' the last case; any other count leaves this branch without adding a rule.
            If FEM.maxLF = 5 Then

                '===============================
                '> Doppelte Klammern bei Psi: Gk*(Qkx+P)+P*Qky+P*Qkz+Psi*Sk+Pk*Lk (WÖRNER, Stahlbeton im Hochbau S. 77 Gl. 7.6 )+Zugbelastung
                combinationtree = New FentaVan.Calculation.LoadCombination
                ' Self-weight takes psf.g, cases 2, 3 and 5 take psf.p, and snow takes the factor
                ' psf.Psi returns for s0, so snow accompanies here rather than leads.
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(1, ELoadCaseType.Selfweight, psf.g))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(2, ELoadCaseType.OtherAction, psf.p))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(3, ELoadCaseType.OtherAction, psf.p))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(4, ELoadCaseType.OtherAction, psf.Psi(snowload.s0(Distributedload.kN_m2))))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(5, ELoadCaseType.OtherAction, psf.p))


                ' The label repeats each term's factor in the same order, separated by '?',
                ' formatted with nf. Nothing ties the text to the tree, so a changed term factor
                ' needs the matching argument changed here too. With psf.g 1.35 and psf.p 1.5 it
                ' reads 1.35*L1?1.5*L2?… subject to nf.
                LastkombineationsRegel = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{4}*L5", psf.g.ToString(nf), psf.p.ToString(nf), psf.p.ToString(nf), psf.Psi(snowload.s0(Distributedload.kN_m2)).ToString(nf), psf.p.ToString(nf)), combinationtree)
                ' Each rule is added as soon as it is built. combinationtree is then assigned a
                ' new object, so earlier rules keep their own term tree.
                bearingList.CombinationRules.Add(LastkombineationsRegel)

                '>Gk*Qkx+P*Qky+P*Qkz+Psi*Sk+Pk*Lk (WÖRNER, Stahlbeton im Hochbau S. 77 Gl. 7.6 )+Zugbelastung
                combinationtree = New FentaVan.Calculation.LoadCombination
                ' Same action factors as the previous rule, but self-weight is taken at 1.0
                ' instead of psf.g.
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(1, ELoadCaseType.Selfweight, 1))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(2, ELoadCaseType.OtherAction, psf.p))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(3, ELoadCaseType.OtherAction, psf.p))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(4, ELoadCaseType.OtherAction, psf.Psi(snowload.s0(Distributedload.kN_m2))))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(5, ELoadCaseType.OtherAction, psf.p))
                ' The literal 1.00 puts this rule's self-weight factor into the label instead of
                ' psf.g.
                LastkombineationsRegel = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{4}*L5", 1.00.ToString(nf), psf.p.ToString(nf), psf.p.ToString(nf), psf.Psi(snowload.s0(Distributedload.kN_m2)).ToString(nf), psf.p.ToString(nf)), combinationtree)
                bearingList.CombinationRules.Add(LastkombineationsRegel)
                '>Gk*Schnee+P*Qkx(1-P/2) Gl. 7.7
                combinationtree = New FentaVan.Calculation.LoadCombination
                ' Snow leads here: case 4 takes psf.p, the other actions drop to the fixed 0.5
                ' factor, and self-weight stays at psf.g.
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(1, ELoadCaseType.Selfweight, psf.g))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(2, ELoadCaseType.OtherAction, 0.5))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(3, ELoadCaseType.OtherAction, 0.5))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(4, ELoadCaseType.OtherAction, psf.p))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(5, ELoadCaseType.OtherAction, 0.5))

                ' The label arguments follow the terms: g, then 0.5, 0.5, p for the snow case 4,
                ' and 0.5 for case 5.
                LastkombineationsRegel = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{4}*L5", psf.g.ToString(nf), 0.5.ToString(nf), 0.5.ToString(nf), psf.p.ToString(nf), 0.5.ToString(nf)), combinationtree)
                bearingList.CombinationRules.Add(LastkombineationsRegel)

                '>Gk*Schnee+P*Qkx(1-P/2) Gl. 7.7
                combinationtree = New FentaVan.Calculation.LoadCombination
                ' The snow-led rule again, with self-weight at 1.0 instead of psf.g.
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(1, ELoadCaseType.Selfweight, 1))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(2, ELoadCaseType.OtherAction, 0.5))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(3, ELoadCaseType.OtherAction, 0.5))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(4, ELoadCaseType.OtherAction, psf.p))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(5, ELoadCaseType.OtherAction, 0.5))
                LastkombineationsRegel = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{4}*L5", 1.00.ToString(nf), 0.5.ToString(nf), 0.5.ToString(nf), psf.p.ToString(nf), 0.5.ToString(nf)), combinationtree)
                bearingList.CombinationRules.Add(LastkombineationsRegel)

                ' Stabilitätskombination 
                '> Gk(max) + P*(kombiLoadsWithSW)
                combinationtree = New FentaVan.Calculation.LoadCombination
                ' Stability rule: self-weight at 1.0 and every other case, snow included, at one
                ' shared factor of 0.3.
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(1, ELoadCaseType.Selfweight, 1))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(2, ELoadCaseType.OtherAction, 0.3))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(3, ELoadCaseType.OtherAction, 0.3))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(4, ELoadCaseType.OtherAction, 0.3))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(5, ELoadCaseType.OtherAction, 0.3))

                ' The label uses the range shorthand L2:L5 with one factor instead of listing each
                ' case; the tree still holds five separate terms.
                LastkombineationsRegel = New LoadCombinationObjectTree(String.Format("L1+{0}*(L2:L5)", 0.3.ToString(nf)), combinationtree)
                bearingList.CombinationRules.Add(LastkombineationsRegel)
            ElseIf FEM.maxLF = 6 Then
                '===============================
                '> Doppelte Klammern bei Psi: Gk*(Qkx+P)+P*Qky+P*Qkz+Psi*Sk+Pk*Lk (WÖRNER, Stahlbeton im Hochbau S. 77 Gl. 7.6 )+Zugbelastung
                combinationtree = New FentaVan.Calculation.LoadCombination
                ' With six cases, snow moves to case 5, and cases 2, 3, 4 and 6 all take psf.p.
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(1, ELoadCaseType.Selfweight, psf.g))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(2, ELoadCaseType.OtherAction, psf.p))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(3, ELoadCaseType.OtherAction, psf.p))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(4, ELoadCaseType.OtherAction, psf.p))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(5, ELoadCaseType.OtherAction, psf.Psi(snowload.s0(Distributedload.kN_m2))))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(6, ELoadCaseType.OtherAction, psf.p))
                ' Five arguments label six cases because {2} serves both L3 and L4. The label
                ' reads g, p, p, p, Psi, p, aligned with the six terms.
                LastkombineationsRegel = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{2}*L4?{3}*L5?{4}*L6", psf.g.ToString(nf), psf.p.ToString(nf), psf.p.ToString(nf), psf.Psi(snowload.s0(Distributedload.kN_m2)).ToString(nf), psf.p.ToString(nf)), combinationtree)
                bearingList.CombinationRules.Add(LastkombineationsRegel)

                '>Gk*Qkx+P*Qky+P*Qkz+Psi*Sk+Pk*Lk (WÖRNER, Stahlbeton im Hochbau S. 77 Gl. 7.6 )+Zugbelastung
                combinationtree = New FentaVan.Calculation.LoadCombination
                ' Six-case variant with self-weight at 1.0; all other factors are as in the rule
                ' above.
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(1, ELoadCaseType.Selfweight, 1))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(2, ELoadCaseType.OtherAction, psf.p))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(3, ELoadCaseType.OtherAction, psf.p))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(4, ELoadCaseType.OtherAction, psf.p))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(5, ELoadCaseType.OtherAction, psf.Psi(snowload.s0(Distributedload.kN_m2))))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(6, ELoadCaseType.OtherAction, psf.p))
                ' Differs from the previous label only in the first argument, the literal 1.00.
                LastkombineationsRegel = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{2}*L4?{3}*L5?{4}*L6", 1.00.ToString(nf), psf.p.ToString(nf), psf.p.ToString(nf), psf.Psi(snowload.s0(Distributedload.kN_m2)).ToString(nf), psf.p.ToString(nf)), combinationtree)
                bearingList.CombinationRules.Add(LastkombineationsRegel)


                '>Gk*Schnee+P*Qkx(1-P/2) Gl. 7.7
                combinationtree = New FentaVan.Calculation.LoadCombination
                ' Snow at case 5 leads with psf.p, while cases 2, 3, 4 and 6 take 0.5.
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(1, ELoadCaseType.Selfweight, psf.g))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(2, ELoadCaseType.OtherAction, 0.5))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(3, ELoadCaseType.OtherAction, 0.5))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(4, ELoadCaseType.OtherAction, 0.5))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(5, ELoadCaseType.OtherAction, psf.p))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(6, ELoadCaseType.OtherAction, 0.5))
                ' Here {2} carries 0.5 for both L3 and L4, and {3} is psf.p for the snow case L5.
                LastkombineationsRegel = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{2}*L4?{3}*L5?{4}*L6", psf.g.ToString(nf), 0.5.ToString(nf), 0.5.ToString(nf), psf.p.ToString(nf), 0.5.ToString(nf)), combinationtree)
                bearingList.CombinationRules.Add(LastkombineationsRegel)

                '>Gk*Schnee+P*Qkx(1-P/2) Gl. 7.7
                combinationtree = New FentaVan.Calculation.LoadCombination
                ' Snow-led six-case rule with self-weight at 1.0.
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(1, ELoadCaseType.Selfweight, 1))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(2, ELoadCaseType.OtherAction, 0.5))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(3, ELoadCaseType.OtherAction, 0.5))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(4, ELoadCaseType.OtherAction, 0.5))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(5, ELoadCaseType.OtherAction, psf.p))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(6, ELoadCaseType.OtherAction, 0.5))
                LastkombineationsRegel = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{2}*L4?{3}*L5?{4}*L6", 1.00.ToString(nf), 0.5.ToString(nf), 0.5.ToString(nf), psf.p.ToString(nf), 0.5.ToString(nf)), combinationtree)
                bearingList.CombinationRules.Add(LastkombineationsRegel)

                ' -> Stabilitätskombination 
                '> Gk(max) + P*(kombiLoadsWithSW)
                combinationtree = New FentaVan.Calculation.LoadCombination
                ' Stability rule over all six cases: self-weight at 1.0 and cases 2 to 6 at 0.3.
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(1, ELoadCaseType.Selfweight, 1))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(2, ELoadCaseType.OtherAction, 0.3))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(3, ELoadCaseType.OtherAction, 0.3))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(4, ELoadCaseType.OtherAction, 0.3))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(5, ELoadCaseType.OtherAction, 0.3))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(6, ELoadCaseType.OtherAction, 0.3))
                ' The range shorthand now ends at L6 to match the six terms.
                LastkombineationsRegel = New LoadCombinationObjectTree(String.Format("L1+{0}*(L2:L6)", 0.3.ToString(nf)), combinationtree)
                bearingList.CombinationRules.Add(LastkombineationsRegel)
            End If
        Else
            ' Without a moment, the handled counts drop by one. For 4, snow is case 3 and the last
            ' case is 4; for 5, snow is case 4. Any other count adds no rules.
            If FEM.maxLF = 4 Then
                'LastKombinationsregel >Berechnung der Stabwerkskomponente

                '1. 1,35*Gk + 1,5*Qkx+1,5*Schnee*0.7
                '=========================================
                combinationtree = New FentaVan.Calculation.LoadCombination
                ' Four terms: self-weight at psf.g, cases 2 and 4 at psf.p, and snow case 3 at the
                ' Psi factor.
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(1, ELoadCaseType.Selfweight, psf.g))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(2, ELoadCaseType.OtherAction, psf.p))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(3, ELoadCaseType.OtherAction, psf.Psi(snowload.s0(Distributedload.kN_m2))))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(4, ELoadCaseType.OtherAction, psf.p))


                ' The {0:0.00} specifier receives a string already produced by ToString(nf).
                ' String.Format applies no numeric format to a string argument, so the label shows
                ' the nf text as it is.
                LastkombineationsRegel = New LoadCombinationObjectTree(String.Format("{0:0.00}*L1?{1}*L2?{2}*L3?{3}*L4", psf.g.ToString(nf), psf.p.ToString(nf), psf.Psi(snowload.s0(Distributedload.kN_m2)).ToString(nf), psf.p.ToString(nf)), combinationtree)
                bearingList.CombinationRules.Add(LastkombineationsRegel)


                '2. 1,0*Gk + 1,5*Qkx+1,5*Schnee*0.7
                combinationtree = New FentaVan.Calculation.LoadCombination
                ' Same as the rule above, but with self-weight at 1.00.
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(1, ELoadCaseType.Selfweight, 1.00))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(2, ELoadCaseType.OtherAction, psf.p))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(3, ELoadCaseType.OtherAction, psf.Psi(snowload.s0(Distributedload.kN_m2))))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(4, ELoadCaseType.OtherAction, psf.p))

                ' The label's first argument is the literal 1.00, to match the self-weight term.
                LastkombineationsRegel = New LoadCombinationObjectTree(String.Format("{0:0.00}*L1?{1}*L2?{2}*L3?{3}*L4", 1.00.ToString(nf), psf.p.ToString(nf), psf.Psi(snowload.s0(Distributedload.kN_m2)).ToString(nf), psf.p.ToString(nf)), combinationtree)

                bearingList.CombinationRules.Add(LastkombineationsRegel)


                '>3. 1,35*Gk + 1,5*Schnee+*1,5*Qkx(1-P/2)
                combinationtree = New FentaVan.Calculation.LoadCombination
                ' Snow case 3 leads with psf.p, cases 2 and 4 drop to 0.5, and self-weight stays
                ' at psf.g.
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(1, ELoadCaseType.Selfweight, psf.g))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(2, ELoadCaseType.OtherAction, 0.5))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(3, ELoadCaseType.OtherAction, psf.p))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(4, ELoadCaseType.OtherAction, 0.5))

                ' Arguments follow the terms: g, 0.5, p for snow, and 0.5 for case 4.
                LastkombineationsRegel = New LoadCombinationObjectTree(String.Format("{0:0.00}*L1?{1}*L2?{2}*L3?{3}*L4", psf.g.ToString(nf), 0.5.ToString(nf), psf.p.ToString(nf), 0.5.ToString(nf)), combinationtree)

                bearingList.CombinationRules.Add(LastkombineationsRegel)


                ' 4) LK Gk + p*Qkx +p*Schnee0.5 
                '===========================================
                combinationtree = New FentaVan.Calculation.LoadCombination
                ' Snow-led four-case rule with self-weight at 1.00.
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(1, ELoadCaseType.Selfweight, 1.00))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(2, ELoadCaseType.OtherAction, 0.5))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(3, ELoadCaseType.OtherAction, psf.p))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(4, ELoadCaseType.OtherAction, 0.5))

                ' The integer 1 is formatted with nf for the self-weight factor. The remaining
                ' arguments match the terms above.
                LastkombineationsRegel = New LoadCombinationObjectTree(String.Format("{0:0.00}*L1?{1}*L2?{2}*L3?{3}*L4", 1.ToString(nf), 0.5.ToString(nf), psf.p.ToString(nf), 0.5.ToString(nf)), combinationtree)

                bearingList.CombinationRules.Add(LastkombineationsRegel)


                '2. phi*L_Zuggurt + P*Stabilisierungskombination
                '===========================================
                '> Stabilitätskombination 
                '> Gk(max) + P*(kombiLoadsWithSW)
                combinationtree = New FentaVan.Calculation.LoadCombination
                ' Stability rule over four cases: self-weight at 1 and cases 2 to 4 at 0.3.
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(1, ELoadCaseType.Selfweight, 1))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(2, ELoadCaseType.OtherAction, 0.3))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(3, ELoadCaseType.OtherAction, 0.3))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(4, ELoadCaseType.OtherAction, 0.3))
                ' The range shorthand L2:L4 covers the three 0.3 terms.
                LastkombineationsRegel = New LoadCombinationObjectTree(String.Format("L1+{0}*(L2:L4)", 0.3.ToString(nf)), combinationtree)

                bearingList.CombinationRules.Add(LastkombineationsRegel)
            ElseIf FEM.maxLF = 5 Then

                '3. 1,35*Gk + 1,5*Qkx+1,5*Schnee*0.7
                '=========================================
                combinationtree = New FentaVan.Calculation.LoadCombination
                ' Five cases without a moment use the same factors as the five-case rule with a
                ' moment: cases 2, 3 and 5 at psf.p and snow case 4 at Psi.
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(1, ELoadCaseType.Selfweight, psf.g))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(2, ELoadCaseType.OtherAction, psf.p))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(3, ELoadCaseType.OtherAction, psf.p))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(4, ELoadCaseType.OtherAction, psf.Psi(snowload.s0(Distributedload.kN_m2))))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(5, ELoadCaseType.OtherAction, psf.p))

                ' {1} serves both L2 and L3, so four arguments label five cases in the order g, p,
                ' p, Psi, p.
                LastkombineationsRegel = New LoadCombinationObjectTree(String.Format("{0:0.00}*L1?{1}*L2?{1}*L3?{2}*L4?{3}*L5", psf.g.ToString(nf), psf.p.ToString(nf), psf.Psi(snowload.s0(Distributedload.kN_m2)).ToString(nf), psf.p.ToString(nf)), combinationtree)
                bearingList.CombinationRules.Add(LastkombineationsRegel)


                '4. 1,0*Gk + 1,5*Qkx+1,5*Schnee*0.7
                combinationtree = New FentaVan.Calculation.LoadCombination
                ' Five-case rule with self-weight at 1.00 and the action factors unchanged.
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(1, ELoadCaseType.Selfweight, 1.00))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(2, ELoadCaseType.OtherAction, psf.p))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(3, ELoadCaseType.OtherAction, psf.p))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(4, ELoadCaseType.OtherAction, psf.Psi(snowload.s0(Distributedload.kN_m2))))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(5, ELoadCaseType.OtherAction, psf.p))

                ' Only the first argument differs from the previous label.
                LastkombineationsRegel = New LoadCombinationObjectTree(String.Format("{0:0.00}*L1?{1}*L2?{1}*L3?{2}*L4?{3}*L5", 1.00.ToString(nf), psf.p.ToString(nf), psf.Psi(snowload.s0(Distributedload.kN_m2)).ToString(nf), psf.p.ToString(nf)), combinationtree)
                bearingList.CombinationRules.Add(LastkombineationsRegel)

                '>3. 1,35*Gk + 1,5*Schnee+*1,5*Qkx(1-P/2)
                combinationtree = New FentaVan.Calculation.LoadCombination
                ' Snow case 4 leads with psf.p, cases 2, 3 and 5 take 0.5, and self-weight stays
                ' at psf.g.
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(1, ELoadCaseType.Selfweight, psf.g))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(2, ELoadCaseType.OtherAction, 0.5))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(3, ELoadCaseType.OtherAction, 0.5))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(4, ELoadCaseType.OtherAction, psf.p))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(5, ELoadCaseType.OtherAction, 0.5))

                ' {1} carries 0.5 for both L2 and L3, and {2} carries psf.p for the snow case L4.
                LastkombineationsRegel = New LoadCombinationObjectTree(String.Format("{0:0.00}*L1?{1}*L2?{1}*L3?{2}*L4?{3}*L5", psf.g.ToString(nf), 0.5.ToString(nf), psf.p.ToString(nf), 0.5.ToString(nf)), combinationtree)
                bearingList.CombinationRules.Add(LastkombineationsRegel)


                ' 4) LK Gk + p*Qkx +p*Schnee0.5 

                combinationtree = New FentaVan.Calculation.LoadCombination
                ' Snow-led five-case rule with self-weight at 1.00.
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(1, ELoadCaseType.Selfweight, 1.00))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(2, ELoadCaseType.OtherAction, 0.5))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(3, ELoadCaseType.OtherAction, 0.5))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(4, ELoadCaseType.OtherAction, psf.p))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(5, ELoadCaseType.OtherAction, 0.5))

                ' Same label layout as above, with the integer 1 as the self-weight factor.
                LastkombineationsRegel = New LoadCombinationObjectTree(String.Format("{0:0.00}*L1?{1}*L2?{1}*L3?{2}*L4?{3}*L5", 1.ToString(nf), 0.5.ToString(nf), psf.p.ToString(nf), 0.5.ToString(nf)), combinationtree)
                bearingList.CombinationRules.Add(LastkombineationsRegel)
                '2. phi*L_Zuggurt + P*Stabilisierungskombination
                '===========================================
                '> Stabilitätskombination 
                '> Gk(max) + P*(kombiLoadsWithSW)
                combinationtree = New FentaVan.Calculation.LoadCombination
                ' Stability rule over five cases: self-weight at 1 and cases 2 to 5 at 0.3.
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(1, ELoadCaseType.Selfweight, 1))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(2, ELoadCaseType.OtherAction, 0.3))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(3, ELoadCaseType.OtherAction, 0.3))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(4, ELoadCaseType.OtherAction, 0.3))
                combinationtree.SubLoadCaseTerms.Add(combinationtree.CreateNewLoadCaseTerm(5, ELoadCaseType.OtherAction, 0.3))

                ' The range shorthand L2:L5 stands for the four 0.3 terms above.
                LastkombineationsRegel = New LoadCombinationObjectTree(String.Format("L1+{0}*(L2:L5)", 0.3.ToString(nf)), combinationtree)

                bearingList.CombinationRules.Add(LastkombineationsRegel)

            End If

        End If

    End Sub

End Class

End Namespace
