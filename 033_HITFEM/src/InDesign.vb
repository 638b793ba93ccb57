' Two FEM generators for Case2 turn project loads into numbered load cases and factored load
' combinations. Case2ONorm01 inherits load writing from Case2GenDIN and replaces only CombiGen,
' which builds combinations over load cases 1 to FEM.maxLF. Case2GenPL.LoadGen writes area, line
' and free line loads into load cases 1 to 6. Its CombiGen then factors those same indices, so
' LoadGen must run first: it sets HasExtraLiveLoads, which decides whether load case 6 joins the
' combinations. Every combination pairs a display rule string with an ILoadCombination holding the
' same factors, and is appended to the shared FemBearingList instance.
Imports SellaVia.Calculation
Imports SellaVia.FEM
Imports SellaVia.Math
Imports SellaVia.Measurement
Imports SellaVia.Common
Imports FentaVan.Calculation
Imports FentaVan.Extensions
Imports HIT.Project
''' <summary>
''' Keeps the base class's constructor and load generation and supplies its own combination set, in
''' which load case 1 is permanent and every further case up to maxLF is a load with duration.
''' </summary>
<FemGeneration(1, "Case2", "ÖNorm01")>
Public Class Case2ONorm01
    Inherits Case2GenDIN

    Sub New(ByVal serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub


    ''' <summary>
    ''' Appends three combinations: permanent at g with live at p, permanent at 1.0 with live at p,
    ''' and permanent at g with live at 0.5 times p.
    ''' </summary>
    Public Overrides Sub CombiGen()
        Dim pfactor As PartialSafetyFactor_gp = CType(Me.Pos.Loads.GetComponent(Of PartialSafetyFactor_gp), PartialSafetyFactor_gp)
        Dim loads As LoadsCase2To3 = CType(Me.Pos.Loads.GetComponent(Of LoadsCase2To3), LoadsCase2To3)
        Dim comb As SellaVia.Calculation.LoadCombination = New SellaVia.Calculation.LoadCombination
        Dim ILcomb As ILoadCombination
        ' Combinations go into the shared bearing list instance, and nothing here clears it, so
        ' each call to CombiGen adds three more entries.
        Dim fbL As FemBearingList = FemBearingList.GetInstance
        Dim Combinationrule As String = String.Empty

        ' The rule text lists the same load cases that the term loops below add. With maxLF = 2 it
        ' is a plain two-term rule; with maxLF = 4, L3 and L4 are appended inside the parentheses
        ' after L2 before the closing bracket.
        If Me.FEM.maxLF = 2 Then
            Combinationrule = "{0}*L1?{1}*L2"
        Else
            Combinationrule = "{0}*L1+{1}*(L2"
            For i As Integer = 3 To Me.FEM.maxLF
                Combinationrule &= "?L" + i.ToString
            Next
            Combinationrule &= ")"
        End If


        ILcomb = New FentaVan.Calculation.LoadCombination
        ' Term 1 takes the permanent factor and each term from 2 to maxLF takes the live factor,
        ' matching the two placeholders of the rule string.
        ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, pfactor.g))
        For i As Integer = 2 To Me.FEM.maxLF
            ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(i, ELoadCaseType.WithDuration, pfactor.p))
        Next
        ' The rule is filled with the same g and p values used for the terms, so the label shown
        ' for the combination agrees with its factors.
        comb = New LoadCombinationObjectTree(String.Format(Combinationrule, pfactor.g.ToString(nf), pfactor.p.ToString(nf)), ILcomb)
        fbL.CombinationRules.Add(comb)


        ' Second combination: the permanent case is unfactored at 1.0 while the live cases keep
        ' factor p.
        ILcomb = New FentaVan.Calculation.LoadCombination
        ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.0))
        For i As Integer = 2 To Me.FEM.maxLF
            ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(i, ELoadCaseType.WithDuration, pfactor.p))
        Next
        ' CInt(1) makes the permanent placeholder print as a whole number, matching the 1.0 term
        ' factor.
        comb = New LoadCombinationObjectTree(String.Format(Combinationrule, CInt(1).ToString(nf), pfactor.p.ToString(nf)), ILcomb)
        fbL.CombinationRules.Add(comb)

        ' Third combination halves the live factor on every case from 2 upward; for example, p =
        ' 1.5 puts 0.75 on each, and the same product is printed in the rule.
        ILcomb = New FentaVan.Calculation.LoadCombination
        ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, pfactor.g))
        For i As Integer = 2 To Me.FEM.maxLF
            ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(i, ELoadCaseType.WithDuration, 0.5 * pfactor.p))
        Next
        comb = New LoadCombinationObjectTree(String.Format(Combinationrule, pfactor.g.ToString(nf), (0.5 * pfactor.p).ToString(nf)), ILcomb)
        fbL.CombinationRules.Add(comb)
    End Sub
End Class

''' <summary>
''' Definition aller Kraft- bzw. Lastfunktionen (nur Case2)
''' </summary>
<FemGeneration(1, "Case2", "PL, PL HIT2")>
Public Class Case2GenPL
    Inherits Case2Gen

    ''' <summary>
    ''' Set by LoadGen when at least one extra line load has a live part above NullTolerance;
    ''' CombiGen reads it to decide whether load case 6 is combined.
    ''' </summary>
    Protected HasExtraLiveLoads As Boolean = False


    Sub New(ByVal serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub


    ''' <summary>
    ''' Really writing Loads, load patterns and so on into fem
    ''' </summary>
    Public Overrides Sub LoadGen()
        ' Base load generation runs first, then the flag is reset so a repeated LoadGen call
        ' starts from false instead of keeping an earlier result.
        MyBase.LoadGen()
        HasExtraLiveLoads = False


        Dim loads As LoadsCase2To3 = CType(Me.Pos.Loads.GetComponent(Of LoadsCase2To3), LoadsCase2To3)
        Dim hitgeom As hHitGeometry = CType(Me.Pos.Geometry.GetComponent(Of hHitGeometry), hHitGeometry)

        ' When gSlabAuto is set, slab self weight is recalculated as thickness times 25; for
        ' example, h = 0.20 m gives 5.0 kN/m². Otherwise the stored gSlab value is used unchanged.
        If loads.gSlabAuto = True Then 'Plattengewicht automatisch geändert, falls h verändert wurde

            loads.gSlab(Distributedload.kN_m2) = hitgeom.h(Linear.m) * 25

        End If

        'Flächenlasten
        FemModeling.SetAreaLoad(1, loads.gSlab(Distributedload.kN_m2), "Platteneigengewicht", "gSlab")
        ' The case numbers given here are the L indices that CombiGen factors: 1 is slab self
        ' weight, 2 is cover, 3 is the railing line load and 4 is the live area load.
        FemModeling.SetAreaLoad(2, loads.gCover(Distributedload.kN_m2), "Belagsgewicht", "gCover")
        ' The railing load always sits on the Down edge of load case 3.
        FemModeling.SetLineLoad(3, loads.gBal(Lineload.kN_m), 0, 0, FemModeling.eLineLoadSide.Down, False, 0, 0, 0, "Geländer", "gGel")
        ' With gBalSurrounding set, the same railing load is also placed on the Up and Right
        ' edges, still within load case 3.
        If loads.gBalSurrounding = True Then
            FemModeling.SetLineLoad(3, loads.gBal(Lineload.kN_m), 0, 0, FemModeling.eLineLoadSide.Up, False, 0, 0, 0, "Geländer", "gGel")
            FemModeling.SetLineLoad(3, loads.gBal(Lineload.kN_m), 0, 0, FemModeling.eLineLoadSide.Right, False, 0, 0, 0, "Geländer", "gGel")
        End If
        FemModeling.SetAreaLoad(4, loads.p(Distributedload.kN_m2), "Flächenverkehrslast", "p")



        'Lasten an den freien kanten


        'abgefragtes randmoment
        If Math.Abs(loads.mR(LineMoment.kNm_m)) > NullTolerance Or loads.ExtraLineLoadList.Count > 0 Then
            ' Load case 5 holds the edge moment. Because the block is entered also when only extra
            ' line loads exist, case 5 is then written even if mR is zero, and CombiGen can refer
            ' to L5 in either situation.
            FemModeling.SetLineLoad(5, 0, loads.mR(LineMoment.kNm_m), 0, FemModeling.eLineLoadSide.Down, False, 0, 0, 0, "Randmoment", "mR")
            If loads.gBalSurrounding = True Then

                ' On the Up edge the moment is passed in the next argument position with its sign
                ' reversed, and on the Right edge in that position with its sign kept, unlike the
                ' Down edge.
                FemModeling.SetLineLoad(5, 0, 0, -loads.mR(LineMoment.kNm_m), FemModeling.eLineLoadSide.Up, False, 0, 0, 0, "Randmoment", "mR")
                FemModeling.SetLineLoad(5, 0, 0, loads.mR(LineMoment.kNm_m), FemModeling.eLineLoadSide.Right, False, 0, 0, 0, "Randmoment", "mR")

            End If

            ' Each extra line load is split into its two parts. A permanent part above
            ' NullTolerance goes into load case 1 beside the slab self weight, and a live part
            ' above NullTolerance goes into load case 6. A part at or below the tolerance is not
            ' written.
            For i As Integer = 0 To loads.ExtraLineLoadList.Count - 1
                If Math.Abs(loads.ExtraLineLoadList(i).g(Lineload.kN_m)) > NullTolerance Then
                    FemModeling.SetFreeLineLoad(1, loads.ExtraLineLoadList(i).Direction.ToString, loads.ExtraLineLoadList(i).x(Linear.m), loads.ExtraLineLoadList(i).y(Linear.m), loads.ExtraLineLoadList(i).l(Linear.m), loads.ExtraLineLoadList(i).g(Lineload.kN_m), False, "zusätzliche Linienlast", "exlq")
                End If
                If Math.Abs(loads.ExtraLineLoadList(i).p(Lineload.kN_m)) > NullTolerance Then
                    FemModeling.SetFreeLineLoad(6, loads.ExtraLineLoadList(i).Direction.ToString, loads.ExtraLineLoadList(i).x(Linear.m), loads.ExtraLineLoadList(i).y(Linear.m), loads.ExtraLineLoadList(i).l(Linear.m), loads.ExtraLineLoadList(i).p(Lineload.kN_m), False, "zusätzliche Linienlast", "exlp")
                    ' Only a live part sets the flag, so extra loads that are purely permanent
                    ' leave load case 6 out of every combination.
                    HasExtraLiveLoads = True
                End If


            Next
        End If

    End Sub
    ''' <summary>
    ''' Really writing combinations into fem
    ''' </summary>
    Public Overrides Sub CombiGen()

        ' Combinations use the L indices written by LoadGen and the HasExtraLiveLoads value it
        ' left, so LoadGen must have run on the same instance before this.
        Dim pfactor As PartialSafetyFactor_PL = CType(Me.Pos.Loads.GetComponent(Of PartialSafetyFactor_PL), PartialSafetyFactor_PL)
        Dim loads As LoadsCase2To3 = CType(Me.Pos.Loads.GetComponent(Of LoadsCase2To3), LoadsCase2To3)

        Dim comb As SellaVia.Calculation.LoadCombination
        ' Entries are appended to the shared bearing list and are not cleared here.
        Dim fbL As FemBearingList = FemBearingList.GetInstance
        Dim ILcomb As ILoadCombination


        'ULS
        If Math.Abs(loads.mR(LineMoment.kNm_m)) > NullTolerance Or HasExtraLiveLoads Then
            ' Edge moment or extra live loads add a combination pair that includes L5. L6 joins
            ' only when extra live loads exist, so a nonzero mR alone gives L1 to L5, while extra
            ' live loads with zero mR give L1 to L6 with a zero-valued L5.
            If HasExtraLiveLoads = False Then
                ILcomb = New FentaVan.Calculation.LoadCombination
                ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, pfactor.gSlab))
                ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(2, ELoadCaseType.WithDuration, pfactor.Cover))
                ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(3, ELoadCaseType.WithDuration, pfactor.Balustrade))
                ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(4, ELoadCaseType.WithDuration, pfactor.pSlab))
                ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(5, ELoadCaseType.WithDuration, pfactor.mR))
                ' Each placeholder takes the same factor as its term, in L order, so the rule text
                ' and the factor list must be changed together.
                comb = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{4}*L5", pfactor.gSlab.ToString(nf), pfactor.Cover.ToString(nf), pfactor.Balustrade.ToString(nf), pfactor.pSlab.ToString(nf), pfactor.mR.ToString(nf)), ILcomb)
                fbL.CombinationRules.Add(comb)

                ' Second member of the pair, with the permanent slab case at 1.0 and the other
                ' factors unchanged.
                ILcomb = New FentaVan.Calculation.LoadCombination
                ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.0))
                ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(2, ELoadCaseType.WithDuration, pfactor.Cover))
                ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(3, ELoadCaseType.WithDuration, pfactor.Balustrade))
                ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(4, ELoadCaseType.WithDuration, pfactor.pSlab))
                ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(5, ELoadCaseType.WithDuration, pfactor.mR))
                comb = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{4}*L5", CDbl(1).ToString(nf), pfactor.Cover.ToString(nf), pfactor.Balustrade.ToString(nf), pfactor.pSlab.ToString(nf), pfactor.mR.ToString(nf)), ILcomb)
                fbL.CombinationRules.Add(comb)
            Else
                ' Same pair as above, extended by load case 6 with the ExLineLoads factor.
                ILcomb = New FentaVan.Calculation.LoadCombination
                ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, pfactor.gSlab))
                ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(2, ELoadCaseType.WithDuration, pfactor.Cover))
                ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(3, ELoadCaseType.WithDuration, pfactor.Balustrade))
                ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(4, ELoadCaseType.WithDuration, pfactor.pSlab))
                ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(5, ELoadCaseType.WithDuration, pfactor.mR))
                ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(6, ELoadCaseType.WithDuration, pfactor.ExLineLoads))
                comb = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{4}*L5?{5}*L6", pfactor.gSlab.ToString(nf), pfactor.Cover.ToString(nf), pfactor.Balustrade.ToString(nf), pfactor.pSlab.ToString(nf), pfactor.mR.ToString(nf), pfactor.ExLineLoads.ToString(nf)), ILcomb)
                fbL.CombinationRules.Add(comb)

                ' Partner of the previous combination, with load case 1 at 1.0.
                ILcomb = New FentaVan.Calculation.LoadCombination
                ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.0))
                ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(2, ELoadCaseType.WithDuration, pfactor.Cover))
                ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(3, ELoadCaseType.WithDuration, pfactor.Balustrade))
                ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(4, ELoadCaseType.WithDuration, pfactor.pSlab))
                ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(5, ELoadCaseType.WithDuration, pfactor.mR))
                ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(6, ELoadCaseType.WithDuration, pfactor.ExLineLoads))
                comb = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{4}*L5?{5}*L6", CDbl(1).ToString(nf), pfactor.Cover.ToString(nf), pfactor.Balustrade.ToString(nf), pfactor.pSlab.ToString(nf), pfactor.mR.ToString(nf), pfactor.ExLineLoads.ToString(nf)), ILcomb)
                fbL.CombinationRules.Add(comb)
            End If
        End If


        ' Added in every case: a combination of the permanent-type cases L1 to L3 only, with no
        ' live area load.
        ILcomb = New FentaVan.Calculation.LoadCombination
        ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, pfactor.gSlab))
        ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(2, ELoadCaseType.WithDuration, pfactor.Cover))
        ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(3, ELoadCaseType.WithDuration, pfactor.Balustrade))
        comb = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3", pfactor.gSlab.ToString(nf), pfactor.Cover.ToString(nf), pfactor.Balustrade.ToString(nf)), ILcomb)
        fbL.CombinationRules.Add(comb)

        ' Same three cases with the slab self weight unfactored at 1.0.
        ILcomb = New FentaVan.Calculation.LoadCombination
        ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.0))
        ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(2, ELoadCaseType.WithDuration, pfactor.Cover))
        ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(3, ELoadCaseType.WithDuration, pfactor.Balustrade))
        comb = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3", CDbl(1).ToString(nf), pfactor.Cover.ToString(nf), pfactor.Balustrade.ToString(nf)), ILcomb)
        fbL.CombinationRules.Add(comb)


        'SLS
        ILcomb = New FentaVan.Calculation.LoadCombination
        ' Added in every case: L1 to L4 with the partial factors, covering the live area load
        ' without edge moment or extra line loads.
        ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, pfactor.gSlab))
        ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(2, ELoadCaseType.WithDuration, pfactor.Cover))
        ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(3, ELoadCaseType.WithDuration, pfactor.Balustrade))
        ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(4, ELoadCaseType.WithDuration, pfactor.pSlab))
        comb = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4", pfactor.gSlab.ToString(nf), pfactor.Cover.ToString(nf), pfactor.Balustrade.ToString(nf), pfactor.pSlab.ToString(nf)), ILcomb)
        fbL.CombinationRules.Add(comb)

        ' Partner of the previous combination, with L1 at 1.0.
        ILcomb = New FentaVan.Calculation.LoadCombination
        ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.0))
        ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(2, ELoadCaseType.WithDuration, pfactor.Cover))
        ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(3, ELoadCaseType.WithDuration, pfactor.Balustrade))
        ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(4, ELoadCaseType.WithDuration, pfactor.pSlab))
        comb = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4", CDbl(1).ToString(nf), pfactor.Cover.ToString(nf), pfactor.Balustrade.ToString(nf), pfactor.pSlab.ToString(nf)), ILcomb)
        fbL.CombinationRules.Add(comb)


        ' Exactly one last combination is built, with L1 at 1.0 and 0.3 on every further case. The
        ' same condition as above decides its range: L2:L6 with extra live loads, L2:L5 with only
        ' an edge moment, otherwise L2:L4.
        If Math.Abs(loads.mR(LineMoment.kNm_m)) > NullTolerance Or HasExtraLiveLoads Then
            If HasExtraLiveLoads = False Then
                ILcomb = New FentaVan.Calculation.LoadCombination
                ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.0))
                ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(2, ELoadCaseType.WithDuration, 0.3))
                ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(3, ELoadCaseType.WithDuration, 0.3))
                ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(4, ELoadCaseType.WithDuration, 0.3))
                ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(5, ELoadCaseType.WithDuration, 0.3))
                ' The range notation in the rule must cover exactly the terms added above; for
                ' example, terms 2 to 5 correspond to L2:L5.
                comb = New LoadCombinationObjectTree(String.Format("L1+{0}*(L2:L5)", 0.3), ILcomb)
            Else
                ILcomb = New FentaVan.Calculation.LoadCombination
                ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.0))
                ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(2, ELoadCaseType.WithDuration, 0.3))
                ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(3, ELoadCaseType.WithDuration, 0.3))
                ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(4, ELoadCaseType.WithDuration, 0.3))
                ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(5, ELoadCaseType.WithDuration, 0.3))
                ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(6, ELoadCaseType.WithDuration, 0.3))
                comb = New LoadCombinationObjectTree(String.Format("L1+{0}*(L2:L6)", 0.3), ILcomb)
            End If


        Else
            ' With no edge moment and no extra live loads, only cases 1 to 4 exist, so the range
            ' stops at L4.
            ILcomb = New FentaVan.Calculation.LoadCombination
            ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.0))
            ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(2, ELoadCaseType.WithDuration, 0.3))
            ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(3, ELoadCaseType.WithDuration, 0.3))
            ILcomb.SubLoadCaseTerms.Add(ILcomb.CreateNewLoadCaseTerm(4, ELoadCaseType.WithDuration, 0.3))
            comb = New LoadCombinationObjectTree(String.Format("L1+{0}*(L2:L4)", 0.3), ILcomb)
        End If
        ' One Add covers all three branches, since each branch assigns comb before it.
        fbL.CombinationRules.Add(comb)

    End Sub
End Class
