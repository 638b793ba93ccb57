' Builds the finite-element load cases and load combination rules for a "Case5" slab model on top
' of Case5Gen. LoadGen first lets the base class run. It then places slab weight, covering weight,
' railing line loads, the traffic area load, an optional edge moment and optional extra line
' loads, numbering the load cases so that later ones follow on from the earlier ones. The traffic
' load is laid out either as three rectangles or as two triangles, depending on which side of the
' node-1-to-node-nK diagonal the inner corner node lies. LoadGen records that choice, and whether
' any extra live line load was placed, in two fields. CombiGen reads those fields, so it must run
' after LoadGen; it appends pairs of rules to the shared FemBearingList, each pair once with the
' factored slab weight and once with factor 1 on load case 1.
Imports System.Drawing
Imports FentaVan.Calculation
Imports FentaVan.Extensions

Imports SellaVia.Calculation
Imports SellaVia.FEM
Imports SellaVia.Math
Imports SellaVia.Measurement

Imports HIT.Project

''' <summary>
''' The attribute arguments tie this generator to "Case5" and to the variants named in the
''' comma-separated third argument.
''' </summary>
<FemGeneration(1, "Case5", "PL, CZ, CZ HIT2, CZ EC2 HIT2, PL HIT2")>
Public Class Case5GenPL
	Inherits Case5Gen
	''' <summary>
	''' Set by LoadGen when at least one extra line load has a live part above NullTolerance, which
	''' means load case ilnr1 + 1 exists. CombiGen then picks the rule set that includes that case.
	''' LoadGen resets it first, so a previous run cannot carry over.
	''' </summary>
	Protected HasExtraLiveLoads As Boolean = False
	''' <summary>
	''' True when LoadGen chose the two-triangle traffic layout. CombiGen takes its load case
	''' numbering from this flag, so both methods must see the same value.
	''' </summary>
	Protected isPolygonLoad As Boolean = False

	''' <summary>
	''' Hands the service provider straight to Case5Gen.
	''' </summary>
	Public Sub New(serviceContainer As IServiceProvider)
		MyBase.New(serviceContainer)
	End Sub

	''' <summary>
	''' Fixes the load case numbers that CombiGen later refers to only by number. 1 is slab weight
	''' plus the permanent parts of extra line loads, 2 is covering and 3 is railing. Traffic starts
	''' at 4, the edge moment goes to ilnr1, and extra live line loads go to ilnr1 + 1.
	''' </summary>
	Public Overrides Sub LoadGen()
		' The base class runs before anything is placed here. The node grid read below
		' (FEM.Knoten, nK, nKx1, nKy1, nKx, nKy) is used as it stands after that call.
		MyBase.LoadGen()
		HasExtraLiveLoads = False
		' Whole-slab area loads, each quantity taken in kN/m².
		FemModeling.SetLAreaLoad(1, Loads.gSlab(Distributedload.kN_m2), "Platteneigengewicht", "gSlab")
		FemModeling.SetLAreaLoad(2, Loads.gCover(Distributedload.kN_m2), "Belagsgewicht", "gCover")
		' Railing loads for case 3 are given as node runs of start node, end node and step. The
		' index arithmetic implies that nodes are numbered column by column: the first nKx1 - 1
		' columns hold nKy1 nodes each, and the rest hold nKy nodes each. Stepping nKy1 from node
		' 1 therefore hits the first node of each short column. Example: nKx1 = 3, nKy1 = 4, nKx =
		' 5, nKy = 6 gives nK = 2·4 + 3·6 = 26 and this run is 1, 5, 9.
		FemModeling.SetLineLoad(3, Loads.gBal(Lineload.kN_m), 0, 0, CType(5, FemModeling.eLineLoadSide), False, 1, (FEM.nKx1 - 1) * FEM.nKy1 + 1, FEM.nKy1, "Geländer", "gGel")
		' Continues the same edge through the taller columns with step nKy, ending at node nK -
		' nKy + 1, the first node of the last column; in the example this is 9, 15, 21.
		FemModeling.SetLineLoad(3, Loads.gBal(Lineload.kN_m), 0, 0, CType(5, FemModeling.eLineLoadSide), False, (FEM.nKx1 - 1) * FEM.nKy1 + 1, FEM.nK - FEM.nKy + 1, FEM.nKy, "Geländer", "gGel")
		' Consecutive nodes of the last column, nK - nKy + 1 up to nK (21 to 26 in the example).
		FemModeling.SetLineLoad(3, Loads.gBal(Lineload.kN_m), 0, 0, CType(5, FemModeling.eLineLoadSide), False, FEM.nK - FEM.nKy + 1, FEM.nK, 1, "Geländer", "gGel")
		' Only when gBalSurrounding is set do two further edges get railing load in the same case
		' 3.
		If Loads.gBalSurrounding Then
			' First column, nodes 1 to nKy1 (1 to 4 in the example).
			FemModeling.SetLineLoad(3, Loads.gBal(Lineload.kN_m), 0, 0, CType(5, FemModeling.eLineLoadSide), False, 1, FEM.nKy1, 1, "Geländer", "gGel")
			' Starts at the last node of column nKx1, index (nKx1 - 1)·nKy1 + nKy, and steps nKy
			' through the remaining nKx - nKx1 columns, ending at nK. In the example this is 14,
			' 20, 26.
			FemModeling.SetLineLoad(3, Loads.gBal(Lineload.kN_m), 0, 0, CType(5, FemModeling.eLineLoadSide), False, FEM.nKy1 * (FEM.nKx1 - 1) + FEM.nKy, FEM.nKy1 * (FEM.nKx1 - 1) + FEM.nKy + (FEM.nKx - FEM.nKx1) * FEM.nKy, FEM.nKy, "Geländer", "gGel")
		End If
		' Overall extents measured from node 1: b runs in x to the first node of the last column,
		' and a runs in y to node nK.
		Dim b As Double = FEM.Knoten(FEM.nK - FEM.nKy + 1).X - FEM.Knoten(1).X
		Dim a As Double = FEM.Knoten(FEM.nK).Y - FEM.Knoten(1).Y
		Dim x As Double = FEM.Knoten(1).X
		' Node nKx1·nKy1 lies in column nKx1 at the nKy1-th position, level with the top of the
		' short columns (node 12 in the example). b1 is its x distance from node 1, and a1 is the
		' height of the short columns, taken from node nKy1.
		Dim b1 As Double = FEM.Knoten(FEM.nKx1 * FEM.nKy1).X - FEM.Knoten(1).X
		Dim a1 As Double = FEM.Knoten(FEM.nKy1).Y - FEM.Knoten(1).Y
		' Width of the part beyond b1; for b = 6 and b1 = 4 this is 2.
		Dim diffx As Double = b - b1
		' Inner corner node used for the side test below.
		Dim pt As PointD = New PointD(FEM.Knoten(FEM.nKx1 * FEM.nKy1).X, FEM.Knoten(FEM.nKx1 * FEM.nKy1).Y)
		' Chooses the traffic layout: triangles when the corner is not on the right side of the
		' directed line from node 1 to node nK, rectangles otherwise. CombiGen reuses this field,
		' so changing the test changes the combination numbering as well.
		isPolygonLoad = Not VectorGeo.IsPointOnRightSide(New Vector2D(FEM.Knoten(1).X, FEM.Knoten(1).Y), New Vector2D(FEM.Knoten(FEM.nK).X, FEM.Knoten(FEM.nK).Y), New Vector2D(pt.X, pt.Y))

		' First load case number after the traffic cases. The edge moment uses it and extra live
		' line loads use ilnr1 + 1, matching the numbers CombiGen writes into its formulas.
		Dim ilnr1 As Byte
		' IsPartialAreaLoading on this component decides whether the traffic regions become
		' separate load cases or share one.
		Dim rc As Case5AreaLoadingSectioning = Pos.Loads.GetComponent(Of Case5AreaLoadingSectioning)()

		If Not isPolygonLoad Then
			' Rectangle layout. Example with x = 0, b = 6, b1 = 4, a = 5, a1 = 3: the rectangles
			' span 0..4 × 0..3, 4..6 × 0..3 and 4..6 × 3..5, and the strip 0..4 × 3..5 carries no
			' traffic load.
			If rc.IsPartialAreaLoading Then
				' Each rectangle gets its own case (4, 5, 6), so CombiGen can list them as L4, L5
				' and L6, each with the pSlab factor.
				FemModeling.SetPartAreaLoad(4, Loads.p(Distributedload.kN_m2), x, 0, x + b1, a1, "Flächenverkehrslast", "p4")
				FemModeling.SetPartAreaLoad(5, Loads.p(Distributedload.kN_m2), x + b1, 0, x + b1 + diffx, a1, "Flächenverkehrslast", "p5")
				FemModeling.SetPartAreaLoad(6, Loads.p(Distributedload.kN_m2), x + b1, a1, x + b1 + diffx, a, "Flächenverkehrslast", "p6")
				' Cases 4 to 6 are now used, so the moment goes to 7 and extra live loads go to 8.
				ilnr1 = 7
			Else
				' Same three rectangles, all placed in case 4, so the traffic acts as one case.
				' Only the trailing keys p4/p5/p6 still tell them apart.
				FemModeling.SetPartAreaLoad(4, Loads.p(Distributedload.kN_m2), x, 0, x + b1, a1, "Flächenverkehrslast", "p4")
				FemModeling.SetPartAreaLoad(4, Loads.p(Distributedload.kN_m2), x + b1, 0, x + b1 + diffx, a1, "Flächenverkehrslast", "p5")
				FemModeling.SetPartAreaLoad(4, Loads.p(Distributedload.kN_m2), x + b1, a1, x + b1 + diffx, a, "Flächenverkehrslast", "p6")
				' Only case 4 is used for traffic, so the moment goes to 5 and extra live loads go
				' to 6.
				ilnr1 = 5
			End If
		Else
			' First triangle: node 1, node nK and the first node of the last column. Coordinates
			' are narrowed to Single because PointF holds Single values.
			Dim points1 As List(Of PointF) = New List(Of PointF)()
			points1.Add(New PointF(CSng(FEM.Knoten(1).X), CSng(FEM.Knoten(1).Y)))
			points1.Add(New PointF(CSng(FEM.Knoten(FEM.nK).X), CSng(FEM.Knoten(FEM.nK).Y)))
			points1.Add(New PointF(CSng(FEM.Knoten(FEM.nK - FEM.nKy + 1).X), CSng(FEM.Knoten(FEM.nK - FEM.nKy + 1).Y)))
			Dim newLoad1 As PolygonFemLoad = New PolygonFemLoad(4, Loads.p(Distributedload.kN_m2), points1, True, "Flächenverkehrslast", "p")
			' Second triangle: node 1, the point at node 1's x and node nK's y, and node nK.
			' Together with the first it covers the bounding rectangle, split along the
			' node-1-to-node-nK diagonal.
			Dim points2 As List(Of PointF) = New List(Of PointF)()
			points2.Add(New PointF(CSng(FEM.Knoten(1).X), CSng(FEM.Knoten(1).Y)))
			points2.Add(New PointF(CSng(FEM.Knoten(1).X), CSng(FEM.Knoten(FEM.nK).Y)))
			points2.Add(New PointF(CSng(FEM.Knoten(FEM.nK).X), CSng(FEM.Knoten(FEM.nK).Y)))
			Dim newLoad2 As PolygonFemLoad
			' With partial loading the second triangle is its own case 5 and ilnr1 becomes 6.
			' Otherwise both triangles share case 4 and ilnr1 becomes 5.
			If rc.IsPartialAreaLoading Then
				newLoad2 = New PolygonFemLoad(5, Loads.p(Distributedload.kN_m2), points2, False, "Flächenverkehrslast", "p")
				ilnr1 = 6
			Else
				newLoad2 = New PolygonFemLoad(4, Loads.p(Distributedload.kN_m2), points2, False, "Flächenverkehrslast", "p")
				ilnr1 = 5
			End If
			' Both triangles go to the model together through FEM.SetPolygonLoads, not through
			' FemModeling like the rectangles.
			Dim plList As List(Of PolygonFemLoad) = New List(Of PolygonFemLoad)()
			plList.Add(newLoad1)
			plList.Add(newLoad2)
			FEM.SetPolygonLoads(plList)
		End If

		' The moment case is also created when mR is within NullTolerance of zero but the
		' extra-line-load list is non-empty. Its loads are then zero, but it still occupies case
		' ilnr1, so extra live loads land on ilnr1 + 1 as CombiGen numbers them.
		If Math.Abs(Loads.mR(LineMoment.kNm_m)) > NullTolerance Or Loads.ExtraLineLoadList.Count > 0 Then
			' The moment follows the same three node runs as the railing, all in case ilnr1. On
			' the first two runs the value goes in the first moment argument, and on the last
			' column it goes in the second.
			FemModeling.SetLineLoad(ilnr1, 0, Loads.mR(LineMoment.kNm_m), 0, CType(5, FemModeling.eLineLoadSide), False, 1, (FEM.nKx1 - 1) * FEM.nKy1 + 1, FEM.nKy1, "Randmoment", "mR")
			FemModeling.SetLineLoad(ilnr1, 0, Loads.mR(LineMoment.kNm_m), 0, CType(5, FemModeling.eLineLoadSide), False, (FEM.nKx1 - 1) * FEM.nKy1 + 1, FEM.nK - FEM.nKy + 1, FEM.nKy, "Randmoment", "mR")
			FemModeling.SetLineLoad(ilnr1, 0, 0, Loads.mR(LineMoment.kNm_m), CType(5, FemModeling.eLineLoadSide), False, FEM.nK - FEM.nKy + 1, FEM.nK, 1, "Randmoment", "mR")
			' Each extra line load is split into a permanent part g and a live part p, each placed
			' only if its magnitude exceeds NullTolerance.
			For i As Integer = 0 To Loads.ExtraLineLoadList.Count - 1
				' The permanent part joins load case 1, so every combination factors it together
				' with the slab weight. The Direction value is passed as its string form.
				If Math.Abs(Loads.ExtraLineLoadList(i).g(Lineload.kN_m)) > NullTolerance Then FemModeling.SetFreeLineLoad(1, Loads.ExtraLineLoadList(i).Direction.ToString(), Loads.ExtraLineLoadList(i).x(Linear.m), Loads.ExtraLineLoadList(i).y(Linear.m), Loads.ExtraLineLoadList(i).l(Linear.m), Loads.ExtraLineLoadList(i).g(Lineload.kN_m), False, "zusätzliche Linienlast", "exlq")
				' Only a live part above NullTolerance creates case ilnr1 + 1 and sets
				' HasExtraLiveLoads. A list holding only permanent parts leaves the flag False, so
				' CombiGen then uses the rules without that case.
				If Math.Abs(Loads.ExtraLineLoadList(i).p(Lineload.kN_m)) > NullTolerance Then
					FemModeling.SetFreeLineLoad(ilnr1 + 1, Loads.ExtraLineLoadList(i).Direction.ToString(), Loads.ExtraLineLoadList(i).x(Linear.m), Loads.ExtraLineLoadList(i).y(Linear.m), Loads.ExtraLineLoadList(i).l(Linear.m), Loads.ExtraLineLoadList(i).p(Lineload.kN_m), False, "zusätzliche Linienlast", "exlp")
					HasExtraLiveLoads = True
				End If
			Next
		End If
	End Sub

	''' <summary>
	''' Uses isPolygonLoad from the last LoadGen call. Before any LoadGen the field is False and the
	''' rectangle numbering is used.
	''' </summary>
	Public Overrides Sub CombiGen()
		If Not isPolygonLoad Then
			CombiGenNotIsPolygonLoad()
		Else
			CombiGenIsPolygonLoad()
		End If
	End Sub

	''' <summary>
	''' Rules for the rectangle layout. With partial loading L4 to L6 are traffic, L7 is the moment
	''' and L8 is extra live loads; otherwise L4 is traffic, L5 the moment and L6 extra live loads.
	''' Every rule is added as a pair: first with pScf.gSlab on L1, then with factor 1 on L1. Only
	''' L1 is Permanent; all other cases, covering included, are Variable.
	''' </summary>
	Private Sub CombiGenNotIsPolygonLoad()
		' Partial safety factors read from the loads' components; pSlab is applied to every
		' traffic case.
		Dim pScf As PartialSafetyFactor_PL = Pos.Loads.GetComponent(Of PartialSafetyFactor_PL)()

		Dim coObj As SellaVia.Calculation.LoadCombination
		' Rules are only appended to this shared list here, in the order built, and nothing is
		' removed.
		Dim frs As FemBearingList = FemBearingList.GetInstance()
		Dim rc As Case5AreaLoadingSectioning = Pos.Loads.GetComponent(Of Case5AreaLoadingSectioning)()

		' Moment rules exist only when LoadGen had a reason to create case ilnr1;
		' HasExtraLiveLoads then decides whether L8 joins them.
		If rc.IsPartialAreaLoading Then
			If Math.Abs(Loads.mR(LineMoment.kNm_m)) > NullTolerance Or HasExtraLiveLoads Then
				If Not HasExtraLiveLoads Then
					' The term list and the text formula describe the same combination, so case
					' numbers and factors must be changed in both.
					Dim locSourceCombi As ILoadCombination = New FentaVan.Calculation.LoadCombination()
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, pScf.gSlab))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, pScf.Cover))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, pScf.Balustrade))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, pScf.pSlab))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(5, ELoadCaseType.Variable, pScf.pSlab))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(6, ELoadCaseType.Variable, pScf.pSlab))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(7, ELoadCaseType.Variable, pScf.mR))
					' Each term is factor*case, joined by "?", with numbers formatted through nf.
					' {3} appears three times because L4, L5 and L6 all take pSlab. With factors
					' G, C, B, P, M the text reads G*L1?C*L2?B*L3?P*L4?P*L5?P*L6?M*L7.
					coObj = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{3}*L5?{3}*L6?{4}*L7",
															   pScf.gSlab.ToString(nf), pScf.Cover.ToString(nf), pScf.Balustrade.ToString(nf), pScf.pSlab.ToString(nf), pScf.mR.ToString(nf)), locSourceCombi)
					frs.CombinationRules.Add(coObj)
					' Second rule of the pair: identical except that case 1 keeps the Permanent
					' type with factor 1 instead of gSlab.
					locSourceCombi = New FentaVan.Calculation.LoadCombination()
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, pScf.Cover))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, pScf.Balustrade))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, pScf.pSlab))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(5, ELoadCaseType.Variable, pScf.pSlab))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(6, ELoadCaseType.Variable, pScf.pSlab))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(7, ELoadCaseType.Variable, pScf.mR))
					coObj = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{3}*L5?{3}*L6?{4}*L7",
															   1.0R.ToString(nf), pScf.Cover.ToString(nf), pScf.Balustrade.ToString(nf), pScf.pSlab.ToString(nf), pScf.mR.ToString(nf)), locSourceCombi)
					frs.CombinationRules.Add(coObj)
				Else
					' Same pair as above with case 8, the extra live line loads, added with the
					' ExLineLoads factor.
					Dim locSourceCombi As ILoadCombination = New FentaVan.Calculation.LoadCombination()
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, pScf.gSlab))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, pScf.Cover))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, pScf.Balustrade))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, pScf.pSlab))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(5, ELoadCaseType.Variable, pScf.pSlab))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(6, ELoadCaseType.Variable, pScf.pSlab))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(7, ELoadCaseType.Variable, pScf.mR))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(8, ELoadCaseType.Variable, pScf.ExLineLoads))
					coObj = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{3}*L5?{3}*L6?{4}*L7?{5}*L8",
															   pScf.gSlab.ToString(nf), pScf.Cover.ToString(nf), pScf.Balustrade.ToString(nf), pScf.pSlab.ToString(nf), pScf.mR.ToString(nf), pScf.ExLineLoads.ToString(nf)), locSourceCombi)
					frs.CombinationRules.Add(coObj)
					locSourceCombi = New FentaVan.Calculation.LoadCombination()
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, pScf.Cover))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, pScf.Balustrade))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, pScf.pSlab))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(5, ELoadCaseType.Variable, pScf.pSlab))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(6, ELoadCaseType.Variable, pScf.pSlab))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(7, ELoadCaseType.Variable, pScf.mR))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(8, ELoadCaseType.Variable, pScf.ExLineLoads))
					coObj = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{3}*L5?{3}*L6?{4}*L7?{5}*L8",
															   1.0R.ToString(nf), pScf.Cover.ToString(nf), pScf.Balustrade.ToString(nf), pScf.pSlab.ToString(nf), pScf.mR.ToString(nf), pScf.ExLineLoads.ToString(nf)), locSourceCombi)
					frs.CombinationRules.Add(coObj)
				End If

			End If
		Else
			' Single traffic case: the moment is L5 and extra live loads are L6, matching ilnr1 =
			' 5 in LoadGen.
			If Math.Abs(Loads.mR(LineMoment.kNm_m)) > NullTolerance Or HasExtraLiveLoads Then
				If Not HasExtraLiveLoads Then
					Dim locSourceCombi As ILoadCombination = New FentaVan.Calculation.LoadCombination()
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, pScf.gSlab))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, pScf.Cover))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, pScf.Balustrade))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, pScf.pSlab))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(5, ELoadCaseType.Variable, pScf.mR))
					coObj = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{4}*L5",
															   pScf.gSlab.ToString(nf), pScf.Cover.ToString(nf), pScf.Balustrade.ToString(nf), pScf.pSlab.ToString(nf), pScf.mR.ToString(nf)), locSourceCombi)
					frs.CombinationRules.Add(coObj)
					locSourceCombi = New FentaVan.Calculation.LoadCombination()
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, pScf.Cover))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, pScf.Balustrade))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, pScf.pSlab))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(5, ELoadCaseType.Variable, pScf.mR))
					coObj = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{4}*L5",
															   1.0R.ToString(nf), pScf.Cover.ToString(nf), pScf.Balustrade.ToString(nf), pScf.pSlab.ToString(nf), pScf.mR.ToString(nf)), locSourceCombi)
					frs.CombinationRules.Add(coObj)
				Else
					' Same pair with L6 for extra live loads, taken only when HasExtraLiveLoads is
					' set.
					Dim locSourceCombi As ILoadCombination = New FentaVan.Calculation.LoadCombination()
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, pScf.gSlab))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, pScf.Cover))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, pScf.Balustrade))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, pScf.pSlab))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(5, ELoadCaseType.Variable, pScf.mR))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(6, ELoadCaseType.Variable, pScf.ExLineLoads))
					coObj = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{4}*L5?{5}*L6",
															   pScf.gSlab.ToString(nf), pScf.Cover.ToString(nf), pScf.Balustrade.ToString(nf), pScf.pSlab.ToString(nf), pScf.mR.ToString(nf), pScf.ExLineLoads.ToString(nf)), locSourceCombi)
					frs.CombinationRules.Add(coObj)
					locSourceCombi = New FentaVan.Calculation.LoadCombination()
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, pScf.Cover))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, pScf.Balustrade))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, pScf.pSlab))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(5, ELoadCaseType.Variable, pScf.mR))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(6, ELoadCaseType.Variable, pScf.ExLineLoads))
					coObj = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{4}*L5?{5}*L6",
															   1.0R.ToString(nf), pScf.Cover.ToString(nf), pScf.Balustrade.ToString(nf), pScf.pSlab.ToString(nf), pScf.mR.ToString(nf), pScf.ExLineLoads.ToString(nf)), locSourceCombi)
					frs.CombinationRules.Add(coObj)
				End If
			End If
		End If
		' Always added, whatever the flags: slab, covering and railing only, with no traffic. As a
		' pair, factored, then with factor 1 on L1.
		Dim locSourceCombi1 As ILoadCombination = New FentaVan.Calculation.LoadCombination()
		locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, pScf.gSlab))
		locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, pScf.Cover))
		locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, pScf.Balustrade))
		coObj = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3",
															   pScf.gSlab.ToString(nf), pScf.Cover.ToString(nf), pScf.Balustrade.ToString(nf)), locSourceCombi1)
		frs.CombinationRules.Add(coObj)
		locSourceCombi1 = New FentaVan.Calculation.LoadCombination()
		locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1))
		locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, pScf.Cover))
		locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, pScf.Balustrade))
		coObj = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3",
															   1.0R.ToString(nf), pScf.Cover.ToString(nf), pScf.Balustrade.ToString(nf)), locSourceCombi1)
		frs.CombinationRules.Add(coObj)

		' Traffic rules without moment or extra loads, always added. With partial loading every
		' region case L4 to L6 takes pSlab.
		If rc.IsPartialAreaLoading Then
			locSourceCombi1 = New FentaVan.Calculation.LoadCombination()
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, pScf.gSlab))
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, pScf.Cover))
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, pScf.Balustrade))
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, pScf.pSlab))
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(5, ELoadCaseType.Variable, pScf.pSlab))
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(6, ELoadCaseType.Variable, pScf.pSlab))
			coObj = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{3}*L5?{3}*L6",
																pScf.gSlab.ToString(nf), pScf.Cover.ToString(nf), pScf.Balustrade.ToString(nf), pScf.pSlab.ToString(nf)), locSourceCombi1)
			frs.CombinationRules.Add(coObj)
			locSourceCombi1 = New FentaVan.Calculation.LoadCombination()
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1))
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, pScf.Cover))
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, pScf.Balustrade))
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, pScf.pSlab))
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(5, ELoadCaseType.Variable, pScf.pSlab))
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(6, ELoadCaseType.Variable, pScf.pSlab))
			coObj = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{3}*L5?{3}*L6",
																1.0R.ToString(nf), pScf.Cover.ToString(nf), pScf.Balustrade.ToString(nf), pScf.pSlab.ToString(nf)), locSourceCombi1)
			frs.CombinationRules.Add(coObj)
		Else
			' One traffic case, L4. The four-term formula matches the single-case numbering from
			' LoadGen.
			locSourceCombi1 = New FentaVan.Calculation.LoadCombination()
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, pScf.gSlab))
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, pScf.Cover))
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, pScf.Balustrade))
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, pScf.pSlab))
			coObj = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4",
																pScf.gSlab.ToString(nf), pScf.Cover.ToString(nf), pScf.Balustrade.ToString(nf), pScf.pSlab.ToString(nf)), locSourceCombi1)
			frs.CombinationRules.Add(coObj)
			locSourceCombi1 = New FentaVan.Calculation.LoadCombination()
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1))
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, pScf.Cover))
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, pScf.Balustrade))
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, pScf.pSlab))
			coObj = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4",
																1.0R.ToString(nf), pScf.Cover.ToString(nf), pScf.Balustrade.ToString(nf), pScf.pSlab.ToString(nf)), locSourceCombi1)
			frs.CombinationRules.Add(coObj)
		End If
	End Sub

	''' <summary>
	''' Rules for the triangle layout. With partial loading L4 and L5 are the two triangles, L6 is
	''' the moment and L7 is extra live loads; otherwise L4 is traffic, L5 the moment and L6 extra
	''' live loads. Each rule is again added as a factored/unfactored pair on L1.
	''' </summary>
	Private Sub CombiGenIsPolygonLoad()
		Dim pScf As PartialSafetyFactor_PL = Pos.Loads.GetComponent(Of PartialSafetyFactor_PL)()

		Dim coObj As SellaVia.Calculation.LoadCombination
		Dim frs As FemBearingList = FemBearingList.GetInstance()

		Dim rc As Case5AreaLoadingSectioning = Pos.Loads.GetComponent(Of Case5AreaLoadingSectioning)()

		' Only the case numbering differs from the rectangle method: two traffic cases here
		' instead of three.
		If rc.IsPartialAreaLoading Then
			If Math.Abs(Loads.mR(LineMoment.kNm_m)) > NullTolerance Or HasExtraLiveLoads Then
				If Not HasExtraLiveLoads Then
					Dim locSourceCombi As ILoadCombination = New FentaVan.Calculation.LoadCombination()
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, pScf.gSlab))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, pScf.Cover))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, pScf.Balustrade))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, pScf.pSlab))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(5, ELoadCaseType.Variable, pScf.pSlab))
					' The moment sits on L6 because LoadGen set ilnr1 = 6 after the two triangle
					' cases.
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(6, ELoadCaseType.Variable, pScf.mR))
					coObj = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{3}*L5?{4}*L6",
															   pScf.gSlab.ToString(nf), pScf.Cover.ToString(nf), pScf.Balustrade.ToString(nf), pScf.pSlab.ToString(nf), pScf.mR.ToString(nf)), locSourceCombi)
					frs.CombinationRules.Add(coObj)
					locSourceCombi = New FentaVan.Calculation.LoadCombination()
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, pScf.Cover))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, pScf.Balustrade))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, pScf.pSlab))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(5, ELoadCaseType.Variable, pScf.pSlab))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(6, ELoadCaseType.Variable, pScf.mR))
					coObj = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{3}*L5?{4}*L6",
															   1.0R.ToString(nf), pScf.Cover.ToString(nf), pScf.Balustrade.ToString(nf), pScf.pSlab.ToString(nf), pScf.mR.ToString(nf)), locSourceCombi)
					frs.CombinationRules.Add(coObj)
				Else
					Dim locSourceCombi As ILoadCombination = New FentaVan.Calculation.LoadCombination()
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, pScf.gSlab))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, pScf.Cover))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, pScf.Balustrade))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, pScf.pSlab))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(5, ELoadCaseType.Variable, pScf.pSlab))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(6, ELoadCaseType.Variable, pScf.mR))
					' Extra live loads are L7 (ilnr1 + 1 = 7). With factors G, C, B, P, M, X the
					' text reads G*L1?C*L2?B*L3?P*L4?P*L5?M*L6?X*L7.
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(7, ELoadCaseType.Variable, pScf.ExLineLoads))
					coObj = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{3}*L5?{4}*L6?{5}*L7",
															   pScf.gSlab.ToString(nf), pScf.Cover.ToString(nf), pScf.Balustrade.ToString(nf), pScf.pSlab.ToString(nf), pScf.mR.ToString(nf), pScf.ExLineLoads.ToString(nf)), locSourceCombi)
					frs.CombinationRules.Add(coObj)
					locSourceCombi = New FentaVan.Calculation.LoadCombination()
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, pScf.Cover))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, pScf.Balustrade))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, pScf.pSlab))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(5, ELoadCaseType.Variable, pScf.pSlab))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(6, ELoadCaseType.Variable, pScf.mR))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(7, ELoadCaseType.Variable, pScf.ExLineLoads))
					coObj = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{3}*L5?{4}*L6?{5}*L7",
															   1.0R.ToString(nf), pScf.Cover.ToString(nf), pScf.Balustrade.ToString(nf), pScf.pSlab.ToString(nf), pScf.mR.ToString(nf), pScf.ExLineLoads.ToString(nf)), locSourceCombi)
					frs.CombinationRules.Add(coObj)
				End If

			End If
		Else
			' Both triangles share L4 here, so the moment is L5 and extra live loads are L6, the
			' same numbers as in the non-partial rectangle case.
			If Math.Abs(Loads.mR(LineMoment.kNm_m)) > NullTolerance Or HasExtraLiveLoads Then
				If Not HasExtraLiveLoads Then
					Dim locSourceCombi As ILoadCombination = New FentaVan.Calculation.LoadCombination()
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, pScf.gSlab))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, pScf.Cover))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, pScf.Balustrade))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, pScf.pSlab))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(5, ELoadCaseType.Variable, pScf.mR))
					coObj = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{4}*L5",
															   pScf.gSlab.ToString(nf), pScf.Cover.ToString(nf), pScf.Balustrade.ToString(nf), pScf.pSlab.ToString(nf), pScf.mR.ToString(nf)), locSourceCombi)
					frs.CombinationRules.Add(coObj)
					locSourceCombi = New FentaVan.Calculation.LoadCombination()
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, pScf.Cover))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, pScf.Balustrade))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, pScf.pSlab))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(5, ELoadCaseType.Variable, pScf.mR))
					coObj = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{4}*L5",
															   1.0R.ToString(nf), pScf.Cover.ToString(nf), pScf.Balustrade.ToString(nf), pScf.pSlab.ToString(nf), pScf.mR.ToString(nf)), locSourceCombi)
					frs.CombinationRules.Add(coObj)
				Else
					Dim locSourceCombi As ILoadCombination = New FentaVan.Calculation.LoadCombination()
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, pScf.gSlab))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, pScf.Cover))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, pScf.Balustrade))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, pScf.pSlab))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(5, ELoadCaseType.Variable, pScf.mR))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(6, ELoadCaseType.Variable, pScf.ExLineLoads))
					coObj = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{4}*L5?{5}*L6",
															   pScf.gSlab.ToString(nf), pScf.Cover.ToString(nf), pScf.Balustrade.ToString(nf), pScf.pSlab.ToString(nf), pScf.mR.ToString(nf), pScf.ExLineLoads.ToString(nf)), locSourceCombi)
					frs.CombinationRules.Add(coObj)
					locSourceCombi = New FentaVan.Calculation.LoadCombination()
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, pScf.Cover))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, pScf.Balustrade))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, pScf.pSlab))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(5, ELoadCaseType.Variable, pScf.mR))
					locSourceCombi.SubLoadCaseTerms.Add(locSourceCombi.CreateNewLoadCaseTerm(6, ELoadCaseType.Variable, pScf.ExLineLoads))
					coObj = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{4}*L5?{5}*L6",
															   1.0R.ToString(nf), pScf.Cover.ToString(nf), pScf.Balustrade.ToString(nf), pScf.pSlab.ToString(nf), pScf.mR.ToString(nf), pScf.ExLineLoads.ToString(nf)), locSourceCombi)
					frs.CombinationRules.Add(coObj)
				End If
			End If
		End If
		' Always-present pair with permanent, covering and railing loads only.
		Dim locSourceCombi1 As ILoadCombination = New FentaVan.Calculation.LoadCombination()
		locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, pScf.gSlab))
		locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, pScf.Cover))
		locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, pScf.Balustrade))
		coObj = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3",
															   pScf.gSlab.ToString(nf), pScf.Cover.ToString(nf), pScf.Balustrade.ToString(nf)), locSourceCombi1)
		frs.CombinationRules.Add(coObj)
		locSourceCombi1 = New FentaVan.Calculation.LoadCombination()
		locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1))
		locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, pScf.Cover))
		locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, pScf.Balustrade))
		coObj = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3",
															   1.0R.ToString(nf), pScf.Cover.ToString(nf), pScf.Balustrade.ToString(nf)), locSourceCombi1)
		frs.CombinationRules.Add(coObj)

		' Traffic without moment: both triangle cases L4 and L5 take pSlab.
		If rc.IsPartialAreaLoading Then
			locSourceCombi1 = New FentaVan.Calculation.LoadCombination()
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, pScf.gSlab))
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, pScf.Cover))
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, pScf.Balustrade))
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, pScf.pSlab))
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(5, ELoadCaseType.Variable, pScf.pSlab))
			coObj = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{3}*L5",
																pScf.gSlab.ToString(nf), pScf.Cover.ToString(nf), pScf.Balustrade.ToString(nf), pScf.pSlab.ToString(nf)), locSourceCombi1)
			frs.CombinationRules.Add(coObj)
			locSourceCombi1 = New FentaVan.Calculation.LoadCombination()
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1))
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, pScf.Cover))
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, pScf.Balustrade))
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, pScf.pSlab))
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(5, ELoadCaseType.Variable, pScf.pSlab))
			coObj = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{3}*L5",
																1.0R.ToString(nf), pScf.Cover.ToString(nf), pScf.Balustrade.ToString(nf), pScf.pSlab.ToString(nf)), locSourceCombi1)
			frs.CombinationRules.Add(coObj)
		Else
			' Single shared traffic case L4, as a factored/unfactored pair.
			locSourceCombi1 = New FentaVan.Calculation.LoadCombination()
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, pScf.gSlab))
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, pScf.Cover))
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, pScf.Balustrade))
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, pScf.pSlab))
			coObj = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4",
																pScf.gSlab.ToString(nf), pScf.Cover.ToString(nf), pScf.Balustrade.ToString(nf), pScf.pSlab.ToString(nf)), locSourceCombi1)
			frs.CombinationRules.Add(coObj)
			locSourceCombi1 = New FentaVan.Calculation.LoadCombination()
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1))
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, pScf.Cover))
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(3, ELoadCaseType.Variable, pScf.Balustrade))
			locSourceCombi1.SubLoadCaseTerms.Add(locSourceCombi1.CreateNewLoadCaseTerm(4, ELoadCaseType.Variable, pScf.pSlab))
			coObj = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4",
																1.0R.ToString(nf), pScf.Cover.ToString(nf), pScf.Balustrade.ToString(nf), pScf.pSlab.ToString(nf)), locSourceCombi1)
			frs.CombinationRules.Add(coObj)
		End If

	End Sub
End Class
