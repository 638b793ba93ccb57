' Adds the SWE snow and load-train load cases to the Case6 FEM model on top of the loads that
' Case6GenDIN generates, then registers load combination rules for them on the FemBearingList
' instance. LoadGen lets the base class build its cases first and then numbers three new ones
' after the highest existing case: two snow area loads that divide the free area into a lower and
' an upper band, and one load-train line load. CombiGen picks a fixed combination layout from the
' size of the line moment mR and the case count in maxLF. In every layout L1 and L2 are permanent,
' the last case takes the load-train factors and the two cases before it take the snow factors,
' which matches the order in which LoadGen appends its cases. All factors come from the
' PartialSafetyFactor_SWE component of the position's loads.
Imports SellaVia.Measurement
Imports HIT.Project

Imports SellaVia.FEM

''' <summary>
''' Reuses all of Case6GenDIN and overrides only load generation and load combination; the attribute
''' tags the class with the Case6 name and the text SWE, SWE HIT2.
''' </summary>
<FemGenerationAttribute(1, "Case6", "SWE, SWE HIT2")>
Public Class Case6GenSWE : Inherits Case6GenDIN

    ''' <summary>
    ''' Passes the service provider straight to Case6GenDIN; this class keeps no fields of its own.
    ''' </summary>
    Public Sub New(serviceContainer As System.IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    ''' <summary>
    ''' Appends three load cases after the base's cases: the lower snow band as LCSnow, the upper
    ''' snow band as LCSnow + 1 and the load train as LCSnow + 2.
    ''' </summary>
    Public Overrides Sub LoadGen()
        ' The base cases must exist before the new numbers are taken, because LCSnow is derived
        ' from the highest case number present in the model.
        MyBase.LoadGen()
        Dim LCSnow As Integer
        Dim SL As SnowLoad = Pos.Loads.GetComponent(Of SnowLoad)
        Dim loadTrain As LoadTrain = Pos.Loads.GetComponent(Of LoadTrain)
        ' Called just before maxLF is read, so the new numbers follow the base's cases; if maxLF
        ' is 5, the snow bands become cases 6 and 7 and the load train case 8.
        Me.FEM.SetMaxLoadCaseNumber()
        LCSnow = Me.FEM.maxLF + 1
        Dim PSF_SWE As PartialSafetyFactor_SWE = Pos.Loads.GetComponent(Of PartialSafetyFactor_SWE)
        ' Width of the loaded area, from the X of node 1 to the X of node nK - nKy + 1; for
        ' example, nK = 20 and nKy = 5 use node 16.
        Dim BreiteFreieFlaeche As Double = Me.FEM.Knoten(Me.FEM.nK - Me.FEM.nKy + 1).X - Me.FEM.Knoten(1).X
        ' Total loaded height, from the Y of node 1 to the Y of node nKy; the upper snow band ends
        ' here in both branches below.
        Dim H_SnowLoad As Double = Me.FEM.Knoten(Me.FEM.nKy).Y - Me.FEM.Knoten(1).Y
        Dim H_ZweiteZone As Double = 0
        ' Both snow bands and the load train start at the X of node 1 and span BreiteFreieFlaeche.
        Dim X_Anfang_SnowLoad As Double = Me.FEM.Knoten(1).X
        ' A value of 0 or less for FEFirstNodeBearingLeft leaves H_ZweiteZone at 0, which sends
        ' the snow to the mid-height split.
        If FEFirstNodeBearingLeft > 0 Then
            ' Measured from node 1, so a bearing node at Y = 1.2 with node 1 at Y = 0 gives a
            ' split height of 1.2.
            H_ZweiteZone = Me.FEM.Knoten(FEFirstNodeBearingLeft).Y - Me.FEM.Knoten(1).Y
        End If
        ' A split height of 0.1 or less, including the 0 left when no bearing node is set, falls
        ' through to the node-based split in the Else branch.
        If H_ZweiteZone > 0.1 Then
            ' Lower band from 0 up to the split height; both bands carry the same intensity,
            ' MueSnow times s0 in kN/m2, and differ only in load case and vertical range.
            FemModeling.SetPartAreaLoad(LCSnow, PSF_SWE.MueSnow * SL.s0(Distributedload.kN_m2), X_Anfang_SnowLoad, 0.0#, X_Anfang_SnowLoad + BreiteFreieFlaeche, H_ZweiteZone, "Schneelast", "p")
            ' Upper band from the split height up to H_SnowLoad, in the next case number, so the
            ' two bands meet exactly at H_ZweiteZone.
            FemModeling.SetPartAreaLoad(LCSnow + 1, PSF_SWE.MueSnow * SL.s0(Distributedload.kN_m2), X_Anfang_SnowLoad, H_ZweiteZone, X_Anfang_SnowLoad + BreiteFreieFlaeche, H_SnowLoad, "Schneelast", "p")
        Else
            ' The split node is found by rounding nKy / 2 with halves away from zero.
            ' nKy = 7 gives node 4, and nKy = 5 gives node 3.
            Dim H_SnowLoad2 As Double = Me.FEM.Knoten(System.Convert.ToInt32(System.Math.Round(Me.FEM.nKy / 2, MidpointRounding.AwayFromZero))).Y
            ' Same two-band layout as the branch above, with the boundary at the Y of the rounded
            ' middle node.
            FemModeling.SetPartAreaLoad(LCSnow, PSF_SWE.MueSnow * SL.s0(Distributedload.kN_m2), X_Anfang_SnowLoad, 0.0#, X_Anfang_SnowLoad + BreiteFreieFlaeche, H_SnowLoad2, "Schneelast", "p")
            FemModeling.SetPartAreaLoad(LCSnow + 1, PSF_SWE.MueSnow * SL.s0(Distributedload.kN_m2), X_Anfang_SnowLoad, H_SnowLoad2, X_Anfang_SnowLoad + BreiteFreieFlaeche, H_SnowLoad, "Schneelast", "p")
        End If
        Dim geometrie As Case2SlabGeometrie = Pos.Geometry.GetComponent(Of Case2SlabGeometrie)
        ' Load-train line load in the third new case, laid in direction X from the area's start
        ' over the full width, with loadTrain.a taken in m and q in kN/m.
        FemModeling.SetFreeLineLoad(LCSnow + 2, "X", X_Anfang_SnowLoad, loadTrain.a(Linear.m), BreiteFreieFlaeche, loadTrain.q(Lineload.kN_m), False, "Lastzug", "LT")
    End Sub

    ''' <summary>
    ''' Builds four combination rules for the case layout found in maxLF and adds each to the
    ''' bearing list; any maxLF not handled below adds no rules. This override does not call the
    ''' base CombiGen.
    ''' </summary>
    Public Overrides Sub CombiGen()
        Dim PSF_SWE As PartialSafetyFactor_SWE = Pos.Loads.GetComponent(Of PartialSafetyFactor_SWE)
        ' Psi is evaluated with the snow load s0 in kN/m2, so the reduced snow factor depends on
        ' this position's snow value.
        Dim SL As SnowLoad = Pos.Loads.GetComponent(Of SnowLoad)
        Dim combTree As SellaVia.Calculation.LoadCombination
        ' Every rule built below is appended to the CombinationRules of the list returned by
        ' GetInstance.
        Dim bearinglist As SellaVia.FEM.FemBearingList = SellaVia.FEM.FemBearingList.GetInstance
        Dim comb As FentaVan.Calculation.ILoadCombination
        ' A line moment above NullTolerance in either sign selects the layouts for 8 or 9 cases;
        ' otherwise the layouts for 7 or 8 cases apply.
        If Math.Abs(Me.Loads.mR(LineMoment.kNm_m)) > NullTolerance Then
            ' Eight cases with a moment: L3 to L5 are ordinary variable cases, L6 and L7 take the
            ' snow factors and L8 the load-train factors.
            If Me.FEM.maxLF = 8 Then

                ' First rule: permanent cases at g, ordinary variable cases and load train at p,
                ' snow cases reduced to Psi(s0).
                comb = New FentaVan.Calculation.LoadCombination
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, PSF_SWE.g))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(2, FentaVan.Calculation.ELoadCaseType.Permanent, PSF_SWE.g))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(3, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(4, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(5, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(6, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.Psi(SL.s0(Distributedload.kN_m2))))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(7, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.Psi(SL.s0(Distributedload.kN_m2))))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(8, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                ' The formula text repeats the factors of comb as numbers formatted with nf, with
                ' {4} serving both snow cases; it has to be changed together with the terms above
                ' whenever a factor changes.
                combTree = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{0}*(L1+L2)+{1}*L3?{2}*L4?{3}*L5?{4}*L6?{4}*L7?{5}*L8", PSF_SWE.g.ToString(nf), PSF_SWE.p.ToString(nf), PSF_SWE.p.ToString(nf), PSF_SWE.p.ToString(nf), PSF_SWE.Psi(SL.s0(Distributedload.kN_m2)).ToString(nf), PSF_SWE.p.ToString(nf)), comb)
                bearinglist.CombinationRules.Add(combTree)

                ' Second rule: the same variable factors as the first, but with the permanent
                ' cases at 1 instead of g.
                comb = New FentaVan.Calculation.LoadCombination
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, 1))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(2, FentaVan.Calculation.ELoadCaseType.Permanent, 1))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(3, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(4, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(5, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(6, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.Psi(SL.s0(Distributedload.kN_m2))))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(7, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.Psi(SL.s0(Distributedload.kN_m2))))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(8, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                ' The permanent factor is the literal 1 formatted with nf, which keeps the text in
                ' step with the factor 1 given to L1 and L2 above.
                combTree = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{0}*(L1+L2)+{1}*L3?{2}*L4?{3}*L5?{4}*L6?{4}*L7?{5}*L8", 1.ToString(nf), PSF_SWE.p.ToString(nf), PSF_SWE.p.ToString(nf), PSF_SWE.p.ToString(nf), PSF_SWE.Psi(SL.s0(Distributedload.kN_m2)).ToString(nf), PSF_SWE.p.ToString(nf)), comb)
                bearinglist.CombinationRules.Add(combTree)

                ' Third rule: the snow cases rise to p while the ordinary variable cases and the
                ' load train drop to 0.5; permanent cases at g.
                comb = New FentaVan.Calculation.LoadCombination
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, PSF_SWE.g))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(2, FentaVan.Calculation.ELoadCaseType.Permanent, PSF_SWE.g))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(3, FentaVan.Calculation.ELoadCaseType.Variable, 0.5))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(4, FentaVan.Calculation.ELoadCaseType.Variable, 0.5))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(5, FentaVan.Calculation.ELoadCaseType.Variable, 0.5))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(6, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(7, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(8, FentaVan.Calculation.ELoadCaseType.Variable, 0.5))
                ' Here {4} carries p for both snow cases, and {1}, {2}, {3} and {5} all carry 0.5.
                combTree = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{0}*(L1+L2)+{1}*L3?{2}*L4?{3}*L5?{4}*L6?{4}*L7?{5}*L8", PSF_SWE.g.ToString(nf), 0.5.ToString(nf), 0.5.ToString(nf), 0.5.ToString(nf), PSF_SWE.p.ToString(nf), 0.5.ToString(nf)), comb)
                bearinglist.CombinationRules.Add(combTree)

                ' Fourth rule: as the third but with the permanent cases at 1, so the four rules
                ' cover both permanent factors for each of the two variable-factor sets.
                comb = New FentaVan.Calculation.LoadCombination
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, 1))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(2, FentaVan.Calculation.ELoadCaseType.Permanent, 1))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(3, FentaVan.Calculation.ELoadCaseType.Variable, 0.5))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(4, FentaVan.Calculation.ELoadCaseType.Variable, 0.5))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(5, FentaVan.Calculation.ELoadCaseType.Variable, 0.5))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(6, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(7, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(8, FentaVan.Calculation.ELoadCaseType.Variable, 0.5))
                combTree = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{0}*(L1+L2)+{1}*L3?{2}*L4?{3}*L5?{4}*L6?{4}*L7?{5}*L8", 1.ToString(nf), 0.5.ToString(nf), 0.5.ToString(nf), 0.5.ToString(nf), PSF_SWE.p.ToString(nf), 0.5.ToString(nf)), comb)
                bearinglist.CombinationRules.Add(combTree)
            ElseIf Me.FEM.maxLF = 9 Then

                ' First nine-case rule: permanent at g, L3 to L6 and L9 at p, snow cases at
                ' Psi(s0).
                comb = New FentaVan.Calculation.LoadCombination
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, PSF_SWE.g))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(2, FentaVan.Calculation.ELoadCaseType.Permanent, PSF_SWE.g))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(3, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(4, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(5, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(6, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(7, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.Psi(SL.s0(Distributedload.kN_m2))))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(8, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.Psi(SL.s0(Distributedload.kN_m2))))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(9, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                ' {3} serves both L5 and L6 and {4} both snow cases L7 and L8, so six values
                ' describe nine cases.
                combTree = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{0}*(L1+L2)+{1}*L3?{2}*L4?{3}*L5?{3}*L6?{4}*L7?{4}*L8?{5}*L9", PSF_SWE.g.ToString(nf), PSF_SWE.p.ToString(nf), PSF_SWE.p.ToString(nf), PSF_SWE.p.ToString(nf), PSF_SWE.Psi(SL.s0(Distributedload.kN_m2)).ToString(nf), PSF_SWE.p.ToString(nf)), comb)
                bearinglist.CombinationRules.Add(combTree)

                ' Second nine-case rule: as the first but with the permanent cases at 1.
                comb = New FentaVan.Calculation.LoadCombination
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, 1))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(2, FentaVan.Calculation.ELoadCaseType.Permanent, 1))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(3, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(4, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(5, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(6, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(7, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.Psi(SL.s0(Distributedload.kN_m2))))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(8, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.Psi(SL.s0(Distributedload.kN_m2))))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(9, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                combTree = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{0}*(L1+L2)+{1}*L3?{2}*L4?{3}*L5?{3}*L6?{4}*L7?{4}*L8?{5}*L9", 1.ToString(nf), PSF_SWE.p.ToString(nf), PSF_SWE.p.ToString(nf), PSF_SWE.p.ToString(nf), PSF_SWE.Psi(SL.s0(Distributedload.kN_m2)).ToString(nf), PSF_SWE.p.ToString(nf)), comb)
                bearinglist.CombinationRules.Add(combTree)

                ' Third nine-case rule: snow cases at p, the four ordinary variable cases and the
                ' load train at 0.5, permanent at g.
                comb = New FentaVan.Calculation.LoadCombination
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, PSF_SWE.g))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(2, FentaVan.Calculation.ELoadCaseType.Permanent, PSF_SWE.g))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(3, FentaVan.Calculation.ELoadCaseType.Variable, 0.5))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(4, FentaVan.Calculation.ELoadCaseType.Variable, 0.5))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(5, FentaVan.Calculation.ELoadCaseType.Variable, 0.5))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(6, FentaVan.Calculation.ELoadCaseType.Variable, 0.5))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(7, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(8, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(9, FentaVan.Calculation.ELoadCaseType.Variable, 0.5))
                ' {3} again covers L5 and L6, here with 0.5, and {4} carries p for both snow
                ' cases.
                combTree = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{0}*(L1+L2)+{1}*L3?{2}*L4?{3}*L5?{3}*L6?{4}*L7?{4}*L8?{5}*L9", PSF_SWE.g.ToString(nf), 0.5.ToString(nf), 0.5.ToString(nf), 0.5.ToString(nf), PSF_SWE.p.ToString(nf), 0.5.ToString(nf)), comb)
                bearinglist.CombinationRules.Add(combTree)

                ' Fourth nine-case rule: as the third but with the permanent cases at 1.
                comb = New FentaVan.Calculation.LoadCombination
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, 1))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(2, FentaVan.Calculation.ELoadCaseType.Permanent, 1))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(3, FentaVan.Calculation.ELoadCaseType.Variable, 0.5))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(4, FentaVan.Calculation.ELoadCaseType.Variable, 0.5))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(5, FentaVan.Calculation.ELoadCaseType.Variable, 0.5))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(6, FentaVan.Calculation.ELoadCaseType.Variable, 0.5))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(7, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(8, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(9, FentaVan.Calculation.ELoadCaseType.Variable, 0.5))
                combTree = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{0}*(L1+L2)+{1}*L3?{2}*L4?{3}*L5?{3}*L6?{4}*L7?{4}*L8?{5}*L9", 1.ToString(nf), 0.5.ToString(nf), 0.5.ToString(nf), 0.5.ToString(nf), PSF_SWE.p.ToString(nf), 0.5.ToString(nf)), comb)
                bearinglist.CombinationRules.Add(combTree)
            End If

        Else
            ' Without a moment, seven cases: L3 and L4 are ordinary variable cases, L5 and L6 take
            ' the snow factors and L7 the load-train factors.
            If Me.FEM.maxLF = 7 Then
                ' First seven-case rule: permanent at g, L3, L4 and L7 at p, snow cases at
                ' Psi(s0).
                comb = New FentaVan.Calculation.LoadCombination
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, PSF_SWE.g))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(2, FentaVan.Calculation.ELoadCaseType.Permanent, PSF_SWE.g))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(3, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(4, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(5, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.Psi(SL.s0(Distributedload.kN_m2))))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(6, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.Psi(SL.s0(Distributedload.kN_m2))))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(7, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                ' Argument 0 is already a string from ToString(nf), so the 0.00 in {0:0.00} is not
                ' applied and the text shows only the nf formatting.
                combTree = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{0:0.00}*(L1+L2)+{1}*L3?{2}*L4?{3}*L5?{3}*L6?{4}*L7", PSF_SWE.g.ToString(nf), PSF_SWE.p.ToString(nf), PSF_SWE.p.ToString(nf), PSF_SWE.Psi(SL.s0(Distributedload.kN_m2)).ToString(nf), PSF_SWE.p.ToString(nf)), comb)
                bearinglist.CombinationRules.Add(combTree)

                ' Second seven-case rule: as the first but with the permanent cases at 1.
                comb = New FentaVan.Calculation.LoadCombination
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, 1))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(2, FentaVan.Calculation.ELoadCaseType.Permanent, 1))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(3, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(4, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(5, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.Psi(SL.s0(Distributedload.kN_m2))))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(6, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.Psi(SL.s0(Distributedload.kN_m2))))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(7, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                combTree = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{0:0.00}*(L1+L2)+{1}*L3?{2}*L4?{3}*L5?{3}*L6?{4}*L7", 1.ToString(nf), PSF_SWE.p.ToString(nf), PSF_SWE.p.ToString(nf), PSF_SWE.Psi(SL.s0(Distributedload.kN_m2)).ToString(nf), PSF_SWE.p.ToString(nf)), comb)
                bearinglist.CombinationRules.Add(combTree)

                ' Third seven-case rule: snow cases at p, L3, L4 and L7 at 0.5, permanent at g.
                comb = New FentaVan.Calculation.LoadCombination
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, PSF_SWE.g))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(2, FentaVan.Calculation.ELoadCaseType.Permanent, PSF_SWE.g))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(3, FentaVan.Calculation.ELoadCaseType.Variable, 0.5))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(4, FentaVan.Calculation.ELoadCaseType.Variable, 0.5))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(5, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(6, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(7, FentaVan.Calculation.ELoadCaseType.Variable, 0.5))
                ' Only five values are passed here, with {3} covering both snow cases and {4} the
                ' load train.
                combTree = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{0:0.00}*(L1+L2)+{1}*L3?{2}*L4?{3}*L5?{3}*L6?{4}*L7", PSF_SWE.g.ToString(nf), 0.5.ToString(nf), 0.5.ToString(nf), PSF_SWE.p.ToString(nf), 0.5.ToString(nf)), comb)
                bearinglist.CombinationRules.Add(combTree)

                ' Fourth seven-case rule: as the third but with the permanent cases at 1.
                comb = New FentaVan.Calculation.LoadCombination
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, 1))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(2, FentaVan.Calculation.ELoadCaseType.Permanent, 1))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(3, FentaVan.Calculation.ELoadCaseType.Variable, 0.5))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(4, FentaVan.Calculation.ELoadCaseType.Variable, 0.5))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(5, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(6, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(7, FentaVan.Calculation.ELoadCaseType.Variable, 0.5))
                combTree = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{0:0.00}*(L1+L2)+{1}*L3?{2}*L4?{3}*L5?{3}*L6?{4}*L7", 1.ToString(nf), 0.5.ToString(nf), 0.5.ToString(nf), PSF_SWE.p.ToString(nf), 0.5.ToString(nf)), comb)
                bearinglist.CombinationRules.Add(combTree)

            ElseIf Me.FEM.maxLF = 8 Then
                ' First rule of this layout: permanent at g, L3 to L5 and L8 at p, snow cases L6
                ' and L7 at Psi(s0).
                comb = New FentaVan.Calculation.LoadCombination
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, PSF_SWE.g))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(2, FentaVan.Calculation.ELoadCaseType.Permanent, PSF_SWE.g))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(3, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(4, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(5, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(6, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.Psi(SL.s0(Distributedload.kN_m2))))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(7, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.Psi(SL.s0(Distributedload.kN_m2))))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(8, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                ' Unlike the eight-case formula with a moment, {2} is reused for L4 and L5, so
                ' five values are passed instead of six.
                combTree = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{0:0.00}*(L1+L2)+{1}*L3?{2}*L4?{2}*L5?{3}*L6?{3}*L7?{4}*L8", PSF_SWE.g.ToString(nf), PSF_SWE.p.ToString(nf), PSF_SWE.p.ToString(nf), PSF_SWE.Psi(SL.s0(Distributedload.kN_m2)).ToString(nf), PSF_SWE.p.ToString(nf)), comb)
                bearinglist.CombinationRules.Add(combTree)

                ' Second rule of this layout: as the first but with the permanent cases at 1.
                comb = New FentaVan.Calculation.LoadCombination
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, 1))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(2, FentaVan.Calculation.ELoadCaseType.Permanent, 1))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(3, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(4, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(5, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(6, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.Psi(SL.s0(Distributedload.kN_m2))))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(7, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.Psi(SL.s0(Distributedload.kN_m2))))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(8, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                combTree = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{0:0.00}*(L1+L2)+{1}*L3?{2}*L4?{2}*L5?{3}*L6?{3}*L7?{4}*L8", 1.ToString(nf), PSF_SWE.p.ToString(nf), PSF_SWE.p.ToString(nf), PSF_SWE.Psi(SL.s0(Distributedload.kN_m2)).ToString(nf), PSF_SWE.p.ToString(nf)), comb)
                bearinglist.CombinationRules.Add(combTree)


                ' Third rule of this layout: snow cases at p, L3 to L5 and the load train at 0.5,
                ' permanent at g.
                comb = New FentaVan.Calculation.LoadCombination
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, PSF_SWE.g))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(2, FentaVan.Calculation.ELoadCaseType.Permanent, PSF_SWE.g))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(3, FentaVan.Calculation.ELoadCaseType.Variable, 0.5))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(4, FentaVan.Calculation.ELoadCaseType.Variable, 0.5))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(5, FentaVan.Calculation.ELoadCaseType.Variable, 0.5))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(6, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(7, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(8, FentaVan.Calculation.ELoadCaseType.Variable, 0.5))
                ' {2} carries 0.5 for L4 and L5, {3} carries p for both snow cases and {4} carries
                ' 0.5 for the load train.
                combTree = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{0:0.00}*(L1+L2)+{1}*L3?{2}*L4?{2}*L5?{3}*L6?{3}*L7?{4}*L8", PSF_SWE.g.ToString(nf), 0.5.ToString(nf), 0.5.ToString(nf), PSF_SWE.p.ToString(nf), 0.5.ToString(nf)), comb)
                bearinglist.CombinationRules.Add(combTree)

                ' Fourth rule of this layout: as the third but with the permanent cases at 1,
                ' closing the set of four rules.
                comb = New FentaVan.Calculation.LoadCombination
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, 1))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(2, FentaVan.Calculation.ELoadCaseType.Permanent, 1))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(3, FentaVan.Calculation.ELoadCaseType.Variable, 0.5))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(4, FentaVan.Calculation.ELoadCaseType.Variable, 0.5))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(5, FentaVan.Calculation.ELoadCaseType.Variable, 0.5))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(6, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(7, FentaVan.Calculation.ELoadCaseType.Variable, PSF_SWE.p))
                comb.SubLoadCaseTerms.Add(comb.CreateNewLoadCaseTerm(8, FentaVan.Calculation.ELoadCaseType.Variable, 0.5))
                combTree = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{0:0.00}*(L1+L2)+{1}*L3?{2}*L4?{2}*L5?{3}*L6?{3}*L7?{4}*L8", 1.ToString(nf), 0.5.ToString(nf), 0.5.ToString(nf), PSF_SWE.p.ToString(nf), 0.5.ToString(nf)), comb)
                bearinglist.CombinationRules.Add(combTree)
            End If
        End If
    End Sub

End Class
