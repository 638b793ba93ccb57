' Builds the finite-element load cases and load combinations for the Case4 slab in three variants.
' Each LoadGen first runs the base LoadGen. It then places these loads into numbered load cases:
' area loads, balustrade line loads on both edges, extra line loads from Loads.ExtraLineLoadList,
' two triangular live-load polygons and optional edge moments. CombiGen then adds
' LoadCombinationObjectTree rules over those case numbers to
' FemBearingList.GetInstance().CombinationRules. Case4GenGP keeps the Case4GenDIN loads and only
' replaces the combinations with factored ones, while Case4GenPL gives each load type its own
' case. The case numbers written in LoadGen and read in CombiGen must stay in step, and Case4GenPL
' needs LoadGen to run before CombiGen.
Imports System.Drawing
Imports SellaVia.Helper
Imports SellaVia.Calculation
Imports SellaVia.Measurement
Imports SellaVia.FEM
Imports HIT.Project

<FemGeneration(1, "Case4", "DIN, ÖNorm97")>
Public Class Case4GenDIN : Inherits Case4Gen

  Public Sub New(ByVal serviceContainer As IServiceProvider)
    MyBase.New(serviceContainer)
  End Sub

  ''' <summary>
  ''' Case numbering: 1 holds self weight, cover, balustrade and the permanent parts of extra line
  ''' loads; 2 and 3 hold the two live-load triangles; 4 holds the edge moment if present; the live
  ''' parts of extra line loads take the next free case.
  ''' </summary>
  Public Overrides Sub LoadGen()
    MyBase.LoadGen()

    'Flächenlasten
    Call FemModeling.SetAreaLoad(1, Loads.gSlab(Distributedload.kN_m2), "Platteneigengewicht", "gSlab")
    Call FemModeling.SetAreaLoad(1, Loads.gCover(Distributedload.kN_m2), "Belagsgewicht", "gCover")

    'Linienlasten
    Call FemModeling.SetLineLoad(1, Loads.gBal(Lineload.kN_m), 0, 0, FemModeling.eLineLoadSide.Left, False, 0, 0, 0, "Geländer", "gGel")
    Call FemModeling.SetLineLoad(1, Loads.gBal(Lineload.kN_m), 0, 0, FemModeling.eLineLoadSide.Right, False, 0, 0, 0, "Geländer", "gGel")

    ' The live part of extra line loads goes to case 5 when an edge moment occupies case 4,
    ' otherwise to case 4, so the case numbers have no gap. Example: mR = 2 kNm/m gives 5, mR = 0
    ' gives 4. IIf returns Object, hence the CInt.
    Dim PartialLoadNo As Integer = CInt(IIf(Math.Abs(Loads.mR(LineMoment.kNm_m)) > NullTolerance, 5, 4))
    ' freie Linienlasten
    For i = 0 To Loads.ExtraLineLoadList.Count - 1
      ' Each extra load carries a permanent part g and a live part p, each applied only if its
      ' magnitude exceeds NullTolerance, so an entry with both near zero adds nothing.
      If Math.Abs(Loads.ExtraLineLoadList(i).g(Lineload.kN_m)) > NullTolerance Then
        Call FemModeling.SetFreeLineLoad(1, Loads.ExtraLineLoadList(i).Direction.ToString(), Loads.ExtraLineLoadList(i).x(Linear.m), Loads.ExtraLineLoadList(i).y(Linear.m), Loads.ExtraLineLoadList(i).l(Linear.m), Loads.ExtraLineLoadList(i).g(Lineload.kN_m), False, "zusätzliche Linienlast", "exlq")
      End If
      If Math.Abs(Loads.ExtraLineLoadList(i).p(Lineload.kN_m)) > NullTolerance Then
        Call FemModeling.SetFreeLineLoad(PartialLoadNo, Loads.ExtraLineLoadList(i).Direction.ToString(), Loads.ExtraLineLoadList(i).x(Linear.m), Loads.ExtraLineLoadList(i).y(Linear.m), Loads.ExtraLineLoadList(i).l(Linear.m), Loads.ExtraLineLoadList(i).p(Lineload.kN_m), False, "zusätzliche Linienlast", "exlp")
      End If
    Next

    'Verkehrslasten Platte
    Dim PointList1 As New List(Of PointF)
    ' The first triangle has corners at Knoten(1), Knoten(nK) and Knoten(nK - nKy + 1). The 1e-10
    ' shifts move the first corner slightly in X and the second slightly in Y off the exact Knoten
    ' coordinates; the second triangle uses no such shift.
    PointList1.Add(New PointF(Me.FEM.Knoten(1).X + 0.0000000001, Me.FEM.Knoten(1).Y))
    PointList1.Add(New PointF(Me.FEM.Knoten(Me.FEM.nK).X, Me.FEM.Knoten(Me.FEM.nK).Y - 0.0000000001))
    PointList1.Add(New PointF(Me.FEM.Knoten(Me.FEM.nK - Me.FEM.nKy + 1).X, Me.FEM.Knoten(Me.FEM.nK - Me.FEM.nKy + 1).Y))
    Dim Load1 As New PolygonFemLoad(2, Loads.p(Distributedload.kN_m2), PointList1, True, "Flächenverkehrslast", "p")

    Dim PointList2 As New List(Of PointF)
    ' The second triangle shares the edge from Knoten(1) to Knoten(nK) with the first and takes
    ' (Knoten(1).X, Knoten(nK).Y) as its third corner, so the two patches are loaded in separate
    ' cases 2 and 3.
    PointList2.Add(New PointF(Me.FEM.Knoten(1).X, Me.FEM.Knoten(1).Y))
    PointList2.Add(New PointF(Me.FEM.Knoten(1).X, Me.FEM.Knoten(Me.FEM.nK).Y))
    PointList2.Add(New PointF(Me.FEM.Knoten(Me.FEM.nK).X, Me.FEM.Knoten(Me.FEM.nK).Y))
    Dim Load2 As New PolygonFemLoad(3, Loads.p(Distributedload.kN_m2), PointList2, False, "Flächenverkehrslast", "p")

    Dim PolygonLoads As New List(Of PolygonFemLoad)
    PolygonLoads.Add(Load1)
    PolygonLoads.Add(Load2)
    ' Both polygons are handed over in one call, with the same Loads.p intensity but different
    ' case numbers.
    Me.FEM.SetPolygonLoads(PolygonLoads)

    ' The edge moment mR reaches the left edge through the second numeric argument and the right
    ' edge through the third, both in case 4, which CombiGen then covers through maxLF.
    If Math.Abs(Loads.mR(LineMoment.kNm_m)) > NullTolerance Then
      Call FemModeling.SetLineLoad(4, 0, Loads.mR(LineMoment.kNm_m), 0, FemModeling.eLineLoadSide.Left, False, 0, 0, 0, "Randmoment", "mR")
      Call FemModeling.SetLineLoad(4, 0, 0, Loads.mR(LineMoment.kNm_m), FemModeling.eLineLoadSide.Right, False, 0, 0, 0, "Randmoment", "mR")
    End If


  End Sub

  ''' <summary>
  ''' Builds one rule over cases 1 to maxLF, all with factor 1.0: case 1 as gravitation, the rest as
  ''' live. Example: maxLF = 4 gives the label "L1?L2?L3?L4" and four terms; with maxLF = 1 both
  ''' loops are skipped and only L1 remains.
  ''' </summary>
  Public Overrides Sub CombiGen()
    Dim LC As New LoadCombination
    Dim kombi As String = "L1"
    For i As Integer = 2 To Me.FEM.maxLF
      kombi &= "?L" & i.ToString
    Next
    Dim LCTree As FentaVan.Calculation.ILoadCombination = New FentaVan.Calculation.LoadCombination
    LCTree.SubLoadCaseTerms.Add(LCTree.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.lcGravitation, 1.0))
    For i As Integer = 2 To Me.FEM.maxLF
      LCTree.SubLoadCaseTerms.Add(LCTree.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.lcLive, 1.0))
    Next
    LC = New LoadCombinationObjectTree(kombi, LCTree)
    ' The rule is added to the rule list held by the shared FemBearingList instance, next to any
    ' rules already there.
    FemBearingList.GetInstance().CombinationRules.Add(LC)
  End Sub

End Class

<FemGeneration(1, "Case4", "DIN 1045-1, DIN 1045-1 (2006), DIN 1045-1 HIT2, ÖNorm01, BEL, SIA 162, SIA 262, SIA 262 HIT2, BS, BEL HIT2, BS HIT2, EC2 CZ HIT2, A HIT2, ETA HIT2")>
Public Class Case4GenGP : Inherits Case4GenDIN

  Public Sub New(ByVal serviceContainer As IServiceProvider)
    MyBase.New(serviceContainer)
  End Sub

  ''' <summary>
  ''' Adds two rules with the same live factor gp.p on cases 2 to maxLF. The first rule weights case
  ''' 1 by gp.g, the second by 1.0.
  ''' </summary>
  Public Overrides Sub CombiGen()
    Dim gp = CType(Pos.Loads.GetComponent(Of PartialSafetyFactor_gp), PartialSafetyFactor_gp)

    Dim LC As New LoadCombination
    Dim BL = FemBearingList.GetInstance

    Dim kombi As String = String.Empty
    ' With exactly two cases the label is "{0}*L1?{1}*L2". Otherwise the live cases are grouped in
    ' brackets behind one factor. Example: maxLF = 4 yields "{0}*L1+{1}*(L2?L3?L4)".
    If (Me.FEM.maxLF = 2) Then
      kombi = "{0}*L1?{1}*L2"
    Else
      kombi = "{0}*L1+{1}*(L2"
      For i As Integer = 3 To Me.FEM.maxLF
        kombi &= "?L" & i.ToString
      Next
      kombi &= ")"
    End If


    Dim lctree As FentaVan.Calculation.ILoadCombination = New FentaVan.Calculation.LoadCombination
    lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.lcGravitation, gp.g))
    For i As Integer = 2 To Me.FEM.maxLF
      lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.lcLive, gp.p))
    Next
    ' {0} and {1} receive gp.g and gp.p formatted with nf, so the label shows the same factors as
    ' the terms in lctree.
    LC = New LoadCombinationObjectTree(String.Format(kombi, gp.g.ToString(nf), gp.p.ToString(nf)), lctree)
    BL.CombinationRules.Add(LC)

    ' Second rule: a new tree with case 1 at 1.0 and the same live factors; the label reuses kombi
    ' with 1.0 in place of gp.g.
    lctree = New FentaVan.Calculation.LoadCombination
    lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.lcGravitation, 1.0))
    For i As Integer = 2 To Me.FEM.maxLF
      lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.lcLive, gp.p))
    Next
    LC = New LoadCombinationObjectTree(String.Format(kombi, 1.0.ToString(nf), gp.p.ToString(nf)), lctree)
    BL.CombinationRules.Add(LC)

  End Sub

End Class

<FemGeneration(1, "Case4", "PL, CZ, CZ HIT2, CZ EC2 HIT2, PL HIT2")>
Public Class Case4GenPL : Inherits Case4Gen
  ''' <summary>
  ''' LoadGen sets this when any extra line load has a live part above NullTolerance. CombiGen reads
  ''' it to decide whether case 7 takes part, so LoadGen must run first.
  ''' </summary>
  Protected HasExtraLiveLoads As Boolean = False

  Public Sub New(ByVal serviceContainer As IServiceProvider)
    MyBase.New(serviceContainer)
  End Sub

  Public Overrides Sub LoadGen()
    MyBase.LoadGen()

    ' Reset here so that a repeated LoadGen with changed input does not keep the flag from an
    ' earlier run.
    HasExtraLiveLoads = False

    'Flächenlasten
    Call FemModeling.SetAreaLoad(1, Loads.gSlab(Distributedload.kN_m2), "Platteneigengewicht", "gSlab")
    Call FemModeling.SetAreaLoad(2, Loads.gCover(Distributedload.kN_m2), "Belagsgewicht", "gCover")

    'Linienlasten
    Call FemModeling.SetLineLoad(3, Loads.gBal(Lineload.kN_m), 0, 0, FemModeling.eLineLoadSide.Left, False, 0, 0, 0, "Geländer", "gGel")
    Call FemModeling.SetLineLoad(3, Loads.gBal(Lineload.kN_m), 0, 0, FemModeling.eLineLoadSide.Right, False, 0, 0, 0, "Geländer", "gGel")

    'Verkehrslasten Platte
    Dim PointList1 As New List(Of PointF)
    ' Same two triangles as in the DIN variant, but without the 1e-10 offsets, and in cases 4 and
    ' 5.
    PointList1.Add(New PointF(Me.FEM.Knoten(1).X, Me.FEM.Knoten(1).Y))
    PointList1.Add(New PointF(Me.FEM.Knoten(Me.FEM.nK).X, Me.FEM.Knoten(Me.FEM.nK).Y))
    PointList1.Add(New PointF(Me.FEM.Knoten(Me.FEM.nK - Me.FEM.nKy + 1).X, Me.FEM.Knoten(Me.FEM.nK - Me.FEM.nKy + 1).Y))
    Dim Load1 As New PolygonFemLoad(4, Loads.p(Distributedload.kN_m2), PointList1, True, "Flächenverkehrslast", "p")

    Dim PointList2 As New List(Of PointF)
    PointList2.Add(New PointF(Me.FEM.Knoten(1).X, Me.FEM.Knoten(1).Y))
    PointList2.Add(New PointF(Me.FEM.Knoten(1).X, Me.FEM.Knoten(Me.FEM.nK).Y))
    PointList2.Add(New PointF(Me.FEM.Knoten(Me.FEM.nK).X, Me.FEM.Knoten(Me.FEM.nK).Y))
    Dim Load2 As New PolygonFemLoad(5, Loads.p(Distributedload.kN_m2), PointList2, False, "Flächenverkehrslast", "p")

    Dim PolygonLoads As New List(Of PolygonFemLoad)
    PolygonLoads.Add(Load1)
    PolygonLoads.Add(Load2)
    Me.FEM.SetPolygonLoads(PolygonLoads)

    ' Entered when there is an edge moment or any extra line load. With mR = 0 but extra loads
    ' present, case 6 still receives both edge line loads with value 0. Extra line loads are
    ' placed only inside this block.
    If Math.Abs(Loads.mR(LineMoment.kNm_m)) > NullTolerance Or Loads.ExtraLineLoadList.Count > 0 Then
      Call FemModeling.SetLineLoad(6, 0, Loads.mR(LineMoment.kNm_m), 0, FemModeling.eLineLoadSide.Left, False, 0, 0, 0, "Randmoment", "mR")
      Call FemModeling.SetLineLoad(6, 0, 0, Loads.mR(LineMoment.kNm_m), FemModeling.eLineLoadSide.Right, False, 0, 0, 0, "Randmoment", "mR")

      For i = 0 To Loads.ExtraLineLoadList.Count - 1
        If Math.Abs(Loads.ExtraLineLoadList(i).g(Lineload.kN_m)) > NullTolerance Then
          Call FemModeling.SetFreeLineLoad(1, Loads.ExtraLineLoadList(i).Direction.ToString(), Loads.ExtraLineLoadList(i).x(Linear.m), Loads.ExtraLineLoadList(i).y(Linear.m), Loads.ExtraLineLoadList(i).l(Linear.m), Loads.ExtraLineLoadList(i).g(Lineload.kN_m), False, "zusätzliche Linienlast", "exlq")
        End If
        If Math.Abs(Loads.ExtraLineLoadList(i).p(Lineload.kN_m)) > NullTolerance Then
          Call FemModeling.SetFreeLineLoad(7, Loads.ExtraLineLoadList(i).Direction.ToString(), Loads.ExtraLineLoadList(i).x(Linear.m), Loads.ExtraLineLoadList(i).y(Linear.m), Loads.ExtraLineLoadList(i).l(Linear.m), Loads.ExtraLineLoadList(i).p(Lineload.kN_m), False, "zusätzliche Linienlast", "exlp")
          ' Only a live part sets the flag. Extra loads with just a permanent part end up in case
          ' 1 and leave case 7 empty.
          HasExtraLiveLoads = True
        End If
      Next
    End If

  End Sub

  ''' <summary>
  ''' Adds four or six rules, as pairs where case 1 is factored once by PSF.gSlab and once by 1.0.
  ''' The pair over six or seven cases comes first and only when mR is non-zero or live extra line
  ''' loads exist. A pair over cases 1 to 3 and a pair over cases 1 to 5 then always follow.
  ''' </summary>
  Public Overrides Sub CombiGen()
    Dim LC As LoadCombination
    Dim PSF = CType(Pos.Loads.GetComponent(Of PartialSafetyFactor_PL), PartialSafetyFactor_PL)
    Dim BL = FemBearingList.GetInstance
    Dim lctree As FentaVan.Calculation.ILoadCombination


    If Math.Abs(Loads.mR(LineMoment.kNm_m)) > NullTolerance Or HasExtraLiveLoads = True Then
      ' Without live extra line loads case 7 was never filled, so the pair covers cases 1 to 6;
      ' otherwise it covers 1 to 7 with PSF.ExLineLoads on case 7. Example: mR = 3 kNm/m and no
      ' extra loads gives the 1 to 6 pair and six rules in total. With mR = 0 and no live extra
      ' loads this block is skipped, leaving four rules.
      If Not HasExtraLiveLoads Then
        lctree = New FentaVan.Calculation.LoadCombination

        lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.lcGravitation, PSF.gSlab))
        lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(2, FentaVan.Calculation.ELoadCaseType.lcLive, PSF.Cover))
        lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(3, FentaVan.Calculation.ELoadCaseType.lcLive, PSF.Balustrade))
        lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(4, FentaVan.Calculation.ELoadCaseType.lcLive, PSF.pSlab))
        lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(5, FentaVan.Calculation.ELoadCaseType.lcLive, PSF.pSlab))
        lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(6, FentaVan.Calculation.ELoadCaseType.lcLive, PSF.mR))
        ' Cases 4 and 5 both use PSF.pSlab, so {3} appears twice in the label; the format
        ' arguments follow the order of the terms.
        LC = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{3}*L5?{4}*L6", PSF.gSlab.ToString(nf), PSF.Cover.ToString(nf), PSF.Balustrade.ToString(nf), PSF.pSlab.ToString(nf), PSF.mR.ToString(nf)), lctree)
        BL.CombinationRules.Add(LC)

        lctree = New FentaVan.Calculation.LoadCombination

        lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.lcGravitation, 1.0))
        lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(2, FentaVan.Calculation.ELoadCaseType.lcLive, PSF.Cover))
        lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(3, FentaVan.Calculation.ELoadCaseType.lcLive, PSF.Balustrade))
        lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(4, FentaVan.Calculation.ELoadCaseType.lcLive, PSF.pSlab))
        lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(5, FentaVan.Calculation.ELoadCaseType.lcLive, PSF.pSlab))
        lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(6, FentaVan.Calculation.ELoadCaseType.lcLive, PSF.mR))
        LC = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{3}*L5?{4}*L6", 1.0.ToString(nf), PSF.Cover.ToString(nf), PSF.Balustrade.ToString(nf), PSF.pSlab.ToString(nf), PSF.mR.ToString(nf)), lctree)
        BL.CombinationRules.Add(LC)
      Else
        lctree = New FentaVan.Calculation.LoadCombination

        lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.lcGravitation, PSF.gSlab))
        lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(2, FentaVan.Calculation.ELoadCaseType.lcLive, PSF.Cover))
        lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(3, FentaVan.Calculation.ELoadCaseType.lcLive, PSF.Balustrade))
        lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(4, FentaVan.Calculation.ELoadCaseType.lcLive, PSF.pSlab))
        lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(5, FentaVan.Calculation.ELoadCaseType.lcLive, PSF.pSlab))
        lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(6, FentaVan.Calculation.ELoadCaseType.lcLive, PSF.mR))
        lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(7, FentaVan.Calculation.ELoadCaseType.lcLive, PSF.ExLineLoads))
        LC = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{3}*L5?{4}*L6?{5}*L7", PSF.gSlab.ToString(nf), PSF.Cover.ToString(nf), PSF.Balustrade.ToString(nf), PSF.pSlab.ToString(nf), PSF.mR.ToString(nf), PSF.ExLineLoads.ToString(nf)), lctree)
        BL.CombinationRules.Add(LC)

        lctree = New FentaVan.Calculation.LoadCombination

        lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.lcGravitation, 1.0))
        lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(2, FentaVan.Calculation.ELoadCaseType.lcLive, PSF.Cover))
        lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(3, FentaVan.Calculation.ELoadCaseType.lcLive, PSF.Balustrade))
        lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(4, FentaVan.Calculation.ELoadCaseType.lcLive, PSF.pSlab))
        lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(5, FentaVan.Calculation.ELoadCaseType.lcLive, PSF.pSlab))
        lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(6, FentaVan.Calculation.ELoadCaseType.lcLive, PSF.mR))
        lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(7, FentaVan.Calculation.ELoadCaseType.lcLive, PSF.ExLineLoads))
        LC = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{3}*L5?{4}*L6?{5}*L7", 1.0.ToString(nf), PSF.Cover.ToString(nf), PSF.Balustrade.ToString(nf), PSF.pSlab.ToString(nf), PSF.mR.ToString(nf), PSF.ExLineLoads.ToString(nf)), lctree)
        BL.CombinationRules.Add(LC)
      End If
    End If

    ' The remaining pairs are added in every case. The first uses the permanent-side cases 1 to 3
    ' alone, with cases 2 and 3 entered as lcLive terms carrying PSF.Cover and PSF.Balustrade.
    lctree = New FentaVan.Calculation.LoadCombination

    lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.lcGravitation, PSF.gSlab))
    lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(2, FentaVan.Calculation.ELoadCaseType.lcLive, PSF.Cover))
    lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(3, FentaVan.Calculation.ELoadCaseType.lcLive, PSF.Balustrade))
    LC = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3", PSF.gSlab.ToString(nf), PSF.Cover.ToString(nf), PSF.Balustrade.ToString(nf)), lctree)
    BL.CombinationRules.Add(LC)

    lctree = New FentaVan.Calculation.LoadCombination

    ' Same terms with case 1 at 1.0 instead of PSF.gSlab, matching the pattern of each pair.
    lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.lcGravitation, 1.0))
    lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(2, FentaVan.Calculation.ELoadCaseType.lcLive, PSF.Cover))
    lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(3, FentaVan.Calculation.ELoadCaseType.lcLive, PSF.Balustrade))
    LC = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3", 1.0.ToString(nf), PSF.Cover.ToString(nf), PSF.Balustrade.ToString(nf)), lctree)
    BL.CombinationRules.Add(LC)

    lctree = New FentaVan.Calculation.LoadCombination

    ' Last pair: cases 1 to 3 as before plus both live triangles 4 and 5 with PSF.pSlab, without
    ' edge moment or extra line loads.
    lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.lcGravitation, PSF.gSlab))
    lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(2, FentaVan.Calculation.ELoadCaseType.lcLive, PSF.Cover))
    lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(3, FentaVan.Calculation.ELoadCaseType.lcLive, PSF.Balustrade))
    lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(4, FentaVan.Calculation.ELoadCaseType.lcLive, PSF.pSlab))
    lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(5, FentaVan.Calculation.ELoadCaseType.lcLive, PSF.pSlab))

    LC = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{3}*L5", PSF.gSlab.ToString(nf), PSF.Cover.ToString(nf), PSF.Balustrade.ToString(nf), PSF.pSlab.ToString(nf)), lctree)
    BL.CombinationRules.Add(LC)

    lctree = New FentaVan.Calculation.LoadCombination

    ' Counterpart of the previous rule with case 1 at 1.0; the label formats 1.0 with nf like the
    ' other factors.
    lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.lcGravitation, 1.0))
    lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(2, FentaVan.Calculation.ELoadCaseType.lcLive, PSF.Cover))
    lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(3, FentaVan.Calculation.ELoadCaseType.lcLive, PSF.Balustrade))
    lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(4, FentaVan.Calculation.ELoadCaseType.lcLive, PSF.pSlab))
    lctree.SubLoadCaseTerms.Add(lctree.CreateNewLoadCaseTerm(5, FentaVan.Calculation.ELoadCaseType.lcLive, PSF.pSlab))
    LC = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{3}*L5", 1.0.ToString(nf), PSF.Cover.ToString(nf), PSF.Balustrade.ToString(nf), PSF.pSlab.ToString(nf)), lctree)
    BL.CombinationRules.Add(LC)
  End Sub

End Class
