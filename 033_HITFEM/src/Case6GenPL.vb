' Builds the loads and load combinations of a finite-element slab model on top of Case6Gen.
' LoadGen runs the base generator, splits the slab along Y into two strips, and places
' self-weight, covering and area live load in separate load cases for each strip. It then adds
' balustrade line loads and, when an edge moment or extra line loads are given, an edge-moment
' case and free line loads. CombiGen reads the PartialSafetyFactor_PL factors and appends
' combination rules to the shared FemBearingList instance. LoadGen must run before CombiGen on the
' same object, because CombiGen uses HasExtraLiveLoads, which only LoadGen sets, to decide whether
' combinations include load case 9.
Imports FentaVan.Calculation
Imports SellaVia.Calculation
Imports SellaVia.FEM
Imports SellaVia.Measurement
Imports HIT.Contract
Imports HIT.Project
''' <summary>
''' Tags the generator with generation number 1, the case name "Case6" and a comma-separated list of
''' variant codes; the code that reads the attribute decides how they are matched.
''' </summary>
<FemGeneration(1, "Case6", "PL, CZ, CZ HIT2, CZ EC2 HIT2, PL HIT2")>
Public Class Case6GenPL
    Inherits Case6Gen
#Region "  Constructors  "
    ''' <summary>
    ''' Hands the service provider on to Case6Gen unchanged.
    ''' </summary>
    Public Sub New(serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub
#End Region
#Region "  Properties  "
    ''' <summary>
    ''' State shared by the two methods: LoadGen writes it and CombiGen reads it to choose the
    ''' combinations that include case 9.
    ''' </summary>
    Protected HasExtraLiveLoads As Boolean = False
#End Region
#Region "  Methods  "
    ''' <summary>
    ''' Runs the base LoadGen first, then defines load cases 1 to 7 on the model, and cases 8 and 9
    ''' only when they are needed.
    ''' </summary>
    Public Overrides Sub LoadGen()
        MyBase.LoadGen()
        ' Reset before the extra-load loop so that a repeat call with an empty list does not keep
        ' a True from the previous call.
        HasExtraLiveLoads = False
        ' Nodes are numbered column by column with nKy nodes per column, so node nK - nKy + 1
        ' starts the last column and this difference is the X extent of the grid. For example, nK
        ' = 35 and nKy = 7 give node 29.
        Dim lx As Double = FEM.Knoten(FEM.nK - FEM.nKy + 1).X - FEM.Knoten(1).X
        ' Node nKy is the last node of the first column, so ly is the Y extent measured from node
        ' 1.
        Dim ly As Double = FEM.Knoten(FEM.nKy).Y - FEM.Knoten(1).Y
        Dim lx_start As Double = 0
        Dim sx As Double = FEM.Knoten(1).X
        ' Despite its name, lx_start is a Y distance: the offset of the first left bearing node
        ' from node 1. It stays 0 when FEFirstNodeBearingLeft is 0 or negative.
        If FEFirstNodeBearingLeft > 0 Then lx_start = FEM.Knoten(FEFirstNodeBearingLeft).Y - FEM.Knoten(1).Y
        ' The strips split at the bearing only when it lies more than 0.1 above node 1. Cases 2
        ' and 4 take the strip from Y = 0 to the split, and cases 1 and 3 take the strip from the
        ' split to ly. Both strips span the full width from sx to sx + lx.
        If lx_start > 0.1 Then
            FemModeling.SetPartAreaLoad(2, Loads.gSlab(Distributedload.kN_m2), sx, 0, sx + lx, lx_start, "Platteneigengewicht", "gSlab")
            FemModeling.SetPartAreaLoad(1, Loads.gSlab(Distributedload.kN_m2), sx, lx_start, sx + lx, ly, "Platteneigengewicht", "gSlab")
            FemModeling.SetPartAreaLoad(4, Loads.gCover(Distributedload.kN_m2), sx, 0, sx + lx, lx_start, "Belagsgewicht", "gCover")
            FemModeling.SetPartAreaLoad(3, Loads.gCover(Distributedload.kN_m2), sx, lx_start, sx + lx, ly, "Belagsgewicht", "gCover")
        Else
            ' Halves round away from zero, so nKy = 7 gives node 4 (from 3.5) and nKy =
            ' 5 gives node 3 (from 2.5). This is the node's own Y, not an offset from node 1.
            Dim lx_middle As Double = FEM.Knoten(Convert.ToInt32(Math.Round(FEM.nKy / 2, MidpointRounding.AwayFromZero))).Y
            ' Uses the same case layout as the bearing split, but the boundary is the middle node
            ' of the first column.
            FemModeling.SetPartAreaLoad(2, Loads.gSlab(Distributedload.kN_m2), sx, 0, sx + lx, lx_middle, "Platteneigengewicht", "gSlab")
            FemModeling.SetPartAreaLoad(1, Loads.gSlab(Distributedload.kN_m2), sx, lx_middle, sx + lx, ly, "Platteneigengewicht", "gSlab")
            FemModeling.SetPartAreaLoad(4, Loads.gCover(Distributedload.kN_m2), sx, 0, sx + lx, lx_middle, "Belagsgewicht", "gCover")
            FemModeling.SetPartAreaLoad(3, Loads.gCover(Distributedload.kN_m2), sx, lx_middle, sx + lx, ly, "Belagsgewicht", "gCover")
        End If
        ' The balustrade load always goes into case 5 along the Down side. With gBalSurrounding,
        ' the Left and Right sides are added to the same case, so all three act together wherever
        ' L5 appears.
        FemModeling.SetLineLoad(5, Loads.gBal(Lineload.kN_m), 0, 0, FemModeling.eLineLoadSide.Down, False, 0, 0, 0, "Geländer", "gGel")
        If Loads.gBalSurrounding Then
            FemModeling.SetLineLoad(5, Loads.gBal(Lineload.kN_m), 0, 0, FemModeling.eLineLoadSide.Left, False, 0, 0, 0, "Geländer", "gGel")
            FemModeling.SetLineLoad(5, Loads.gBal(Lineload.kN_m), 0, 0, FemModeling.eLineLoadSide.Right, False, 0, 0, 0, "Geländer", "gGel")
        End If

        ' Live load p is split at the same boundary as the dead loads, with the lower strip in
        ' case 7 and the upper strip in case 6, so the two strips stay in distinct cases.
        If lx_start > 0.1 Then
            FemModeling.SetPartAreaLoad(7, Loads.p(Distributedload.kN_m2), sx, 0, sx + lx, lx_start, "Flächenverkehrslast", "p")
            FemModeling.SetPartAreaLoad(6, Loads.p(Distributedload.kN_m2), sx, lx_start, sx + lx, ly, "Flächenverkehrslast", "p")
        Else
            ' Recomputes the same middle-node Y as the dead-load branch. Both must stay identical
            ' so that live and dead strips share one boundary.
            Dim lx_middle As Double = FEM.Knoten(Convert.ToInt32(Math.Round(FEM.nKy / 2, MidpointRounding.AwayFromZero))).Y
            FemModeling.SetPartAreaLoad(7, Loads.p(Distributedload.kN_m2), sx, 0, sx + lx, lx_middle, "Flächenverkehrslast", "p")
            FemModeling.SetPartAreaLoad(6, Loads.p(Distributedload.kN_m2), sx, lx_middle, sx + lx, ly, "Flächenverkehrslast", "p")
        End If
        ' Taken when the edge moment exceeds NullTolerance in magnitude or any extra line load
        ' exists. In the second case, case 8 is still created with a moment of 0, so it exists for
        ' the combinations that reference L8.
        If Math.Abs(Loads.mR(LineMoment.kNm_m)) > NullTolerance Or Loads.ExtraLineLoadList.Count > 0 Then
            FemModeling.SetLineLoad(8, 0, Loads.mR(LineMoment.kNm_m), 0, FemModeling.eLineLoadSide.Down, False, 0, 0, 0, "Randmoment", "mR")
            For i As Integer = 0 To Loads.ExtraLineLoadList.Count - 1
                ' Each extra line load is split in two. Its g part is added to case 1, joining the
                ' upper-strip slab self-weight and taking its factor. Its p part goes to case 9.
                FemModeling.SetFreeLineLoad(1, Loads.ExtraLineLoadList(i).Direction.ToString, Loads.ExtraLineLoadList(i).x(Linear.m), Loads.ExtraLineLoadList(i).y(Linear.m), Loads.ExtraLineLoadList(i).l(Linear.m), Loads.ExtraLineLoadList(i).g(Lineload.kN_m), False, "zusätzliche Linienlast", "exlq")
                FemModeling.SetFreeLineLoad(9, Loads.ExtraLineLoadList(i).Direction.ToString, Loads.ExtraLineLoadList(i).x(Linear.m), Loads.ExtraLineLoadList(i).y(Linear.m), Loads.ExtraLineLoadList(i).l(Linear.m), Loads.ExtraLineLoadList(i).p(Lineload.kN_m), False, "zusätzliche Linienlast", "exlp")
                ' Set on every item, so it ends True whenever the list is non-empty.
                HasExtraLiveLoads = True
            Next
        End If
    End Sub

    ''' <summary>
    ''' Does not call the base CombiGen. Every rule added here relies on the case numbers LoadGen
    ''' assigned.
    ''' </summary>
    Public Overrides Sub CombiGen()
        ' Each factor is used twice: as a term factor and, formatted with nf, in the formula text.
        ' Any change must be made in both places.
        Dim Partials As PartialSafetyFactor_PL = Pos.Loads.GetComponent(Of PartialSafetyFactor_PL)()
        Dim Comb As SellaVia.Calculation.LoadCombination
        Dim NewCombi As ILoadCombination
        ' The rules go into the instance returned by GetInstance, and this method only appends to
        ' its CombinationRules; nothing here clears them.
        Dim BearingList As FemBearingList = FemBearingList.GetInstance
        ' The edge-moment pairs are built only when LoadGen created case 8. HasExtraLiveLoads
        ' stands in for the mR test because case 8 also exists when only extra loads were given.
        If Math.Abs(Loads.mR(LineMoment.kNm_m)) > NullTolerance Or HasExtraLiveLoads Then
            '========================================================
            '   Mit Randmoment
            '========================================================
            If HasExtraLiveLoads = False Then
                ' Without extra live loads, the pair uses cases 1 to 8. Its two members differ
                ' only in the factor on L1 and L2: Partials.gSlab in the first, 1 in the second.
                NewCombi = New FentaVan.Calculation.LoadCombination
                NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentAction, Partials.gSlab))
                NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(2, ELoadCaseType.PermanentAction, Partials.gSlab))
                NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(3, ELoadCaseType.PermanentAction, Partials.Cover))
                NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(4, ELoadCaseType.PermanentAction, Partials.Cover))
                NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(5, ELoadCaseType.LiveLoadAction, Partials.Balustrade))
                NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(6, ELoadCaseType.LiveLoadAction, Partials.pSlab))
                NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(7, ELoadCaseType.LiveLoadAction, Partials.pSlab))
                NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(8, ELoadCaseType.LiveLoadAction, Partials.mR))
                ' The formula mirrors the terms: {0} to {5} are filled in order with the gSlab,
                ' Cover, Balustrade, pSlab, pSlab and mR factors. With factors g, c, b, p and m,
                ' the text reads g*(L1+L2)+c*(L3+L4)+b*L5?p*L6?p*L7?m*L8.
                Comb = New LoadCombinationObjectTree(String.Format("{0}*(L1+L2)+{1}*(L3+L4)+{2}*L5?{3}*L6?{4}*L7?{5}*L8", Partials.gSlab.ToString(nf), Partials.Cover.ToString(nf), Partials.Balustrade.ToString(nf), Partials.pSlab.ToString(nf), Partials.pSlab.ToString(nf), Partials.mR.ToString(nf)), NewCombi)
                BearingList.CombinationRules.Add(Comb)

                NewCombi = New FentaVan.Calculation.LoadCombination
                NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentAction, 1))
                NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(2, ELoadCaseType.PermanentAction, 1))
                NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(3, ELoadCaseType.PermanentAction, Partials.Cover))
                NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(4, ELoadCaseType.PermanentAction, Partials.Cover))
                NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(5, ELoadCaseType.LiveLoadAction, Partials.Balustrade))
                NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(6, ELoadCaseType.LiveLoadAction, Partials.pSlab))
                NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(7, ELoadCaseType.LiveLoadAction, Partials.pSlab))
                NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(8, ELoadCaseType.LiveLoadAction, Partials.mR))
                Comb = New LoadCombinationObjectTree(String.Format("{0}*(L1+L2)+{1}*(L3+L4)+{2}*L5?{3}*L6?{4}*L7?{5}*L8", 1.0R.ToString(nf), Partials.Cover.ToString(nf), Partials.Balustrade.ToString(nf), Partials.pSlab.ToString(nf), Partials.pSlab.ToString(nf), Partials.mR.ToString(nf)), NewCombi)
                BearingList.CombinationRules.Add(Comb)
            Else
                ' With extra live loads, the pair gains case 9 at Partials.ExLineLoads and a
                ' seventh placeholder {6} for it. L8 stays in the pair even when mR is 0.
                NewCombi = New FentaVan.Calculation.LoadCombination
                NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentAction, Partials.gSlab))
                NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(2, ELoadCaseType.PermanentAction, Partials.gSlab))
                NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(3, ELoadCaseType.PermanentAction, Partials.Cover))
                NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(4, ELoadCaseType.PermanentAction, Partials.Cover))
                NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(5, ELoadCaseType.LiveLoadAction, Partials.Balustrade))
                NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(6, ELoadCaseType.LiveLoadAction, Partials.pSlab))
                NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(7, ELoadCaseType.LiveLoadAction, Partials.pSlab))
                NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(8, ELoadCaseType.LiveLoadAction, Partials.mR))
                NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(9, ELoadCaseType.LiveLoadAction, Partials.ExLineLoads))
                Comb = New LoadCombinationObjectTree(String.Format("{0}*(L1+L2)+{1}*(L3+L4)+{2}*L5?{3}*L6?{4}*L7?{5}*L8?{6}*L9", Partials.gSlab.ToString(nf), Partials.Cover.ToString(nf), Partials.Balustrade.ToString(nf), Partials.pSlab.ToString(nf), Partials.pSlab.ToString(nf), Partials.mR.ToString(nf), Partials.ExLineLoads.ToString(nf)), NewCombi)
                BearingList.CombinationRules.Add(Comb)

                ' Second member of the pair, again with L1 and L2 at factor 1.
                NewCombi = New FentaVan.Calculation.LoadCombination
                NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentAction, 1))
                NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(2, ELoadCaseType.PermanentAction, 1))
                NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(3, ELoadCaseType.PermanentAction, Partials.Cover))
                NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(4, ELoadCaseType.PermanentAction, Partials.Cover))
                NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(5, ELoadCaseType.LiveLoadAction, Partials.Balustrade))
                NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(6, ELoadCaseType.LiveLoadAction, Partials.pSlab))
                NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(7, ELoadCaseType.LiveLoadAction, Partials.pSlab))
                NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(8, ELoadCaseType.LiveLoadAction, Partials.mR))
                NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(9, ELoadCaseType.LiveLoadAction, Partials.ExLineLoads))
                Comb = New LoadCombinationObjectTree(String.Format("{0}*(L1+L2)+{1}*(L3+L4)+{2}*L5?{3}*L6?{4}*L7?{5}*L8?{6}*L9", 1.0R.ToString(nf), Partials.Cover.ToString(nf), Partials.Balustrade.ToString(nf), Partials.pSlab.ToString(nf), Partials.pSlab.ToString(nf), Partials.mR.ToString(nf), Partials.ExLineLoads.ToString(nf)), NewCombi)
                BearingList.CombinationRules.Add(Comb)
            End If
        End If
        '========================================================
        '   Combi ohne Randmoment
        '========================================================
        NewCombi = New FentaVan.Calculation.LoadCombination
        ' Four combinations are always added from here, none with L8 or L9. Two carry permanent
        ' loads only, and two add the live strips L6 and L7.
        NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentAction, Partials.gSlab))
        NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(2, ELoadCaseType.PermanentAction, Partials.gSlab))
        NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(3, ELoadCaseType.PermanentAction, Partials.Cover))
        NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(4, ELoadCaseType.PermanentAction, Partials.Cover))
        ' In this permanent-only pair, the balustrade term is entered as PermanentAction rather
        ' than the LiveLoadAction used for L5 elsewhere, but it keeps the Balustrade factor.
        NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(5, ELoadCaseType.PermanentAction, Partials.Balustrade))
        Comb = New LoadCombinationObjectTree(String.Format("{0}*(L1+L2)+{1}*(L3+L4)+{2}*L5", Partials.gSlab.ToString(nf), Partials.Cover.ToString(nf), Partials.Balustrade.ToString(nf)), NewCombi)
        BearingList.CombinationRules.Add(Comb)

        NewCombi = New FentaVan.Calculation.LoadCombination
        ' Same as the previous combination, with the slab self-weight at factor 1.
        NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentAction, 1))
        NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(2, ELoadCaseType.PermanentAction, 1))
        NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(3, ELoadCaseType.PermanentAction, Partials.Cover))
        NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(4, ELoadCaseType.PermanentAction, Partials.Cover))
        NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(5, ELoadCaseType.PermanentAction, Partials.Balustrade))
        Comb = New LoadCombinationObjectTree(String.Format("{0}*(L1+L2)+{1}*(L3+L4)+{2}*L5", 1.0R.ToString(nf), Partials.Cover.ToString(nf), Partials.Balustrade.ToString(nf)), NewCombi)
        BearingList.CombinationRules.Add(Comb)

        ' Live pair: L5 returns to LiveLoadAction, and both area live load strips join with pSlab.
        NewCombi = New FentaVan.Calculation.LoadCombination
        NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentAction, Partials.gSlab))
        NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(2, ELoadCaseType.PermanentAction, Partials.gSlab))
        NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(3, ELoadCaseType.PermanentAction, Partials.Cover))
        NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(4, ELoadCaseType.PermanentAction, Partials.Cover))
        NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(5, ELoadCaseType.LiveLoadAction, Partials.Balustrade))
        NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(6, ELoadCaseType.LiveLoadAction, Partials.pSlab))
        NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(7, ELoadCaseType.LiveLoadAction, Partials.pSlab))
        Comb = New LoadCombinationObjectTree(String.Format("{0}*(L1+L2)+{1}*(L3+L4)+{2}*L5?{3}*L6?{4}*L7", Partials.gSlab.ToString(nf), Partials.Cover.ToString(nf), Partials.Balustrade.ToString(nf), Partials.pSlab.ToString(nf), Partials.pSlab.ToString(nf)), NewCombi)
        BearingList.CombinationRules.Add(Comb)

        ' Last combination, identical to the previous one except that L1 and L2 are at factor 1.
        ' CombiGen therefore adds four rules, or six when case 8 exists.
        NewCombi = New FentaVan.Calculation.LoadCombination
        NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentAction, 1))
        NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(2, ELoadCaseType.PermanentAction, 1))
        NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(3, ELoadCaseType.PermanentAction, Partials.Cover))
        NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(4, ELoadCaseType.PermanentAction, Partials.Cover))
        NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(5, ELoadCaseType.LiveLoadAction, Partials.Balustrade))
        NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(6, ELoadCaseType.LiveLoadAction, Partials.pSlab))
        NewCombi.SubLoadCaseTerms.Add(NewCombi.CreateNewLoadCaseTerm(7, ELoadCaseType.LiveLoadAction, Partials.pSlab))
        Comb = New LoadCombinationObjectTree(String.Format("{0}*(L1+L2)+{1}*(L3+L4)+{2}*L5?{3}*L6?{4}*L7", 1.0R.ToString(nf), Partials.Cover.ToString(nf), Partials.Balustrade.ToString(nf), Partials.pSlab.ToString(nf), Partials.pSlab.ToString(nf)), NewCombi)
        BearingList.CombinationRules.Add(Comb)
    End Sub
#End Region

End Class
