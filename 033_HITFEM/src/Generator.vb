' Defines two Case4 FEM generators that extend Case4GenDIN: Case4GenSWEEC2 and Case4GenUSHIT2.
' Each LoadGen runs the base load generation and then appends a snow load case numbered one past
' the current highest case. Each CombiGen then reads FEM.maxLF and builds combinations. Every
' combination pairs an ILoadCombination, holding a factor for each load case, with a formatted
' text expression, and is added to the shared FemBearingList instance. CombiGen does not refresh
' maxLF itself, and it gives the snow factors to case number maxLF, so it relies on that number
' having reached the snow case LoadGen appended.
Imports FentaVan.Calculation
Imports FentaVan.Extensions
Imports SellaVia.Calculation
Imports SellaVia.Common
Imports SellaVia.FEM
Imports SellaVia.Measurement
Imports HIT.Project


#Region "DIN"
''' <summary>
''' In this variant the snow area load is scaled by MueSnow when it is generated. The combinations
''' come from fixed templates chosen by the number of load cases.
''' </summary>
<FemGenerationAttribute(1, "Case4", "SWE EC2 HIT2")>
Public Class Case4GenSWEEC2
	Inherits Case4GenDIN
	
	Public Sub New(serviceContainer As IServiceProvider)
		MyBase.New(serviceContainer)
	End Sub

	
	''' <summary>
	''' SetMaxLoadCaseNumber runs after the base generation so lf follows the highest case the base
	''' created. The snow area load is s0 in kN/m² times MueSnow; for example, s0 = 2.0 and MueSnow
	''' = 0.8 give 1.6 kN/m² on case lf.
	''' </summary>
	Public Overrides Sub LoadGen()
		MyBase.LoadGen()
		Dim lf As Integer
		Dim snow As SnowLoad = Pos.Loads.GetComponent(Of SnowLoad)
		FEM.SetMaxLoadCaseNumber()
		lf = FEM.maxLF + 1
		Dim safety As PartialSafetyFactor_SWE = Pos.Loads.GetComponent(Of PartialSafetyFactor_SWE)
		FemModeling.SetAreaLoad(lf, safety.MueSnow * snow.s0(Distributedload.kN_m2), "Schneelast", "p")
		
	End Sub
	
	''' <summary>
	''' Each accepted case count yields three combinations, with case 1 permanent, cases 2 to n−1
	''' imposed and case n snow. The first uses g, 0.7·p on imposed and p·Psi(s0) on snow. The
	''' second uses 0.89·g, full p on imposed and p·Psi(s0) on snow. The third uses 0.89·g, 0.7·p on
	''' imposed and full p on snow.
	''' </summary>
	Public Overrides Sub CombiGen()
		Dim safety As PartialSafetyFactor_SWE = Pos.Loads.GetComponent(Of PartialSafetyFactor_SWE)
		Dim snow As SnowLoad = Pos.Loads.GetComponent(Of SnowLoad)
		Dim comb As SellaVia.Calculation.LoadCombination
		Dim FemBearings As FemBearingList = FemBearingList.GetInstance()
		Dim combRule As ILoadCombination
		
		' A line moment mR larger than NullTolerance makes 5 and 6 the accepted case counts;
		' otherwise 4 and 5 are accepted. For any other maxLF, no combination is added. The maxLF
		' = 5 blocks in both branches are identical, so with five cases mR does not change the
		' result.
		If Math.Abs(Loads.mR(LineMoment.kNm_m)) > NullTolerance Then
			If FEM.maxLF = 5 Then 'Verkehrslast
				' Here snow accompanies: case 1 gets g, cases 2–4 get 0.7·p and case 5 gets
				' p·Psi(s0). If p were 1.5, each 0.7 term would carry 1.05.
				combRule = New FentaVan.Calculation.LoadCombination
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentLoad, safety.g))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(2, ELoadCaseType.ImposedLoad, safety.p * 0.7))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(3, ELoadCaseType.ImposedLoad, safety.p * 0.7))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(4, ELoadCaseType.ImposedLoad, safety.p * 0.7))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(5, ELoadCaseType.ImposedLoad, safety.p * safety.Psi(snow.s0(Distributedload.kN_m2))))
				
				' The text is formatted separately from the numeric terms, so the two must be
				' edited together. The placeholders are {0} g, {1} p, {2} 0.7 and {3} Psi, so
				' "{1}*{2}" on L2 to L4 matches p*0.7 in the terms.
				comb = New LoadCombinationObjectTree(String.Format(
					"{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{2}*L4?{1}*{3}*L5",
					safety.g.ToString(nf),
					safety.p.ToString(nf),
					0.7.ToString(nf),
					safety.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf)),
					combRule)
				FemBearings.CombinationRules.Add(comb)
				
				' The permanent factor drops to 0.89·g here. In this string {2} is 0.89, so the
				' leading "{2}*{0}" reproduces 0.89·g.
				combRule = New FentaVan.Calculation.LoadCombination
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentLoad, 0.89 * safety.g))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(2, ELoadCaseType.ImposedLoad, safety.p))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(3, ELoadCaseType.ImposedLoad, safety.p))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(4, ELoadCaseType.ImposedLoad, safety.p))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(5, ELoadCaseType.ImposedLoad, safety.p * safety.Psi(snow.s0(Distributedload.kN_m2))))
				
				comb = New LoadCombinationObjectTree(String.Format(
					"{2}*{0}*L1?{1}*L2?{1}*L3?{1}*L4?{1}*{3}*L5",
					safety.g.ToString(nf),
					safety.p.ToString(nf),
					0.89.ToString(nf),
					safety.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf)),
					combRule)
				FemBearings.CombinationRules.Add(comb)
				
				' Here snow leads with full p, and the imposed cases take 0.7·p. The placeholder
				' order shifts again: {2} is 0.7 and {3} is 0.89.
				combRule = New FentaVan.Calculation.LoadCombination
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentLoad, 0.89 * safety.g))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(2, ELoadCaseType.ImposedLoad, safety.p * 0.7))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(3, ELoadCaseType.ImposedLoad, safety.p * 0.7))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(4, ELoadCaseType.ImposedLoad, safety.p * 0.7))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(5, ELoadCaseType.ImposedLoad, safety.p))
				
				comb = New LoadCombinationObjectTree(String.Format(
					"{3}*{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{2}*L4?{1}*L5",
					safety.g.ToString(nf),
					safety.p.ToString(nf),
					0.7.ToString(nf),
					0.89.ToString(nf)),
					combRule)
				FemBearings.CombinationRules.Add(comb)
			ElseIf FEM.maxLF = 6 Then 'Verkehrslast
				' These are the same three patterns with one more imposed case, so the snow
				' factors move from case 5 to case 6.
				combRule = New FentaVan.Calculation.LoadCombination
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentLoad, safety.g))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(2, ELoadCaseType.ImposedLoad, safety.p * 0.7))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(3, ELoadCaseType.ImposedLoad, safety.p * 0.7))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(4, ELoadCaseType.ImposedLoad, safety.p * 0.7))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(5, ELoadCaseType.ImposedLoad, safety.p * 0.7))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(6, ELoadCaseType.ImposedLoad, safety.p * safety.Psi(snow.s0(Distributedload.kN_m2))))
				
				comb = New LoadCombinationObjectTree(String.Format(
					"{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{2}*L4?{1}*{2}*L5?{1}*{3}*L6",
					safety.g.ToString(nf),
					safety.p.ToString(nf),
					0.7.ToString(nf),
					safety.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf)),
					combRule)
				FemBearings.CombinationRules.Add(comb)
				
				combRule = New FentaVan.Calculation.LoadCombination
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentLoad, 0.89 * safety.g))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(2, ELoadCaseType.ImposedLoad, safety.p))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(3, ELoadCaseType.ImposedLoad, safety.p))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(4, ELoadCaseType.ImposedLoad, safety.p))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(5, ELoadCaseType.ImposedLoad, safety.p))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(6, ELoadCaseType.ImposedLoad, safety.p * safety.Psi(snow.s0(Distributedload.kN_m2))))
				
				comb = New LoadCombinationObjectTree(String.Format(
					"{2}*{0}*L1?{1}*L2?{1}*L3?{1}*L4?{1}*L5?{1}*{3}*L6",
					safety.g.ToString(nf),
					safety.p.ToString(nf),
					0.89.ToString(nf),
					safety.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf)),
					combRule)
				FemBearings.CombinationRules.Add(comb)
				
				combRule = New FentaVan.Calculation.LoadCombination
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentLoad, 0.89 * safety.g))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(2, ELoadCaseType.ImposedLoad, safety.p * 0.7))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(3, ELoadCaseType.ImposedLoad, safety.p * 0.7))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(4, ELoadCaseType.ImposedLoad, safety.p * 0.7))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(5, ELoadCaseType.ImposedLoad, safety.p * 0.7))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(6, ELoadCaseType.ImposedLoad, safety.p))
				
				comb = New LoadCombinationObjectTree(String.Format(
					"{3}*{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{2}*L4?{1}*{2}*L5?{1}*L6",
					safety.g.ToString(nf),
					safety.p.ToString(nf),
					0.7.ToString(nf),
					0.89.ToString(nf)),
					combRule)
				FemBearings.CombinationRules.Add(comb)
			End If
		Else
			' With four cases, cases 2 and 3 are imposed and case 4 carries the snow factors; the
			' three patterns stay the same.
			If FEM.maxLF = 4 Then
				combRule = New FentaVan.Calculation.LoadCombination
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentLoad, safety.g))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(2, ELoadCaseType.ImposedLoad, safety.p * 0.7))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(3, ELoadCaseType.ImposedLoad, safety.p * 0.7))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(4, ELoadCaseType.ImposedLoad, safety.p * safety.Psi(snow.s0(Distributedload.kN_m2))))
				
				comb = New LoadCombinationObjectTree(String.Format(
					"{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{3}*L4",
					safety.g.ToString(nf),
					safety.p.ToString(nf),
					0.7.ToString(nf),
					safety.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf)),
					combRule)
				FemBearings.CombinationRules.Add(comb)
				
				combRule = New FentaVan.Calculation.LoadCombination
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentLoad, 0.89 * safety.g))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(2, ELoadCaseType.ImposedLoad, safety.p))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(3, ELoadCaseType.ImposedLoad, safety.p))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(4, ELoadCaseType.ImposedLoad, safety.p * safety.Psi(snow.s0(Distributedload.kN_m2))))
				
				comb = New LoadCombinationObjectTree(String.Format(
					"{2}*{0}*L1?{1}*L2?{1}*L3?{1}*{3}*L4",
					safety.g.ToString(nf),
					safety.p.ToString(nf),
					0.89.ToString(nf),
					safety.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf)),
					combRule)
				FemBearings.CombinationRules.Add(comb)
				
				combRule = New FentaVan.Calculation.LoadCombination
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentLoad, 0.89 * safety.g))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(2, ELoadCaseType.ImposedLoad, safety.p * 0.7))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(3, ELoadCaseType.ImposedLoad, safety.p * 0.7))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(4, ELoadCaseType.ImposedLoad, safety.p))
				
				comb = New LoadCombinationObjectTree(String.Format(
					"{3}*{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*L4",
					safety.g.ToString(nf),
					safety.p.ToString(nf),
					0.7.ToString(nf),
					0.89.ToString(nf)),
					combRule)
				FemBearings.CombinationRules.Add(comb)
			ElseIf FEM.maxLF = 5 Then 'Verkehrslast
				' This block matches the maxLF = 5 block of the mR branch term for term.
				combRule = New FentaVan.Calculation.LoadCombination
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentLoad, safety.g))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(2, ELoadCaseType.ImposedLoad, safety.p * 0.7))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(3, ELoadCaseType.ImposedLoad, safety.p * 0.7))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(4, ELoadCaseType.ImposedLoad, safety.p * 0.7))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(5, ELoadCaseType.ImposedLoad, safety.p * safety.Psi(snow.s0(Distributedload.kN_m2))))
				
				comb = New LoadCombinationObjectTree(String.Format(
					"{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{2}*L4?{1}*{3}*L5",
					safety.g.ToString(nf),
					safety.p.ToString(nf),
					0.7.ToString(nf),
					safety.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf)),
					combRule)
				FemBearings.CombinationRules.Add(comb)
				
				combRule = New FentaVan.Calculation.LoadCombination
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentLoad, 0.89 * safety.g))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(2, ELoadCaseType.ImposedLoad, safety.p))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(3, ELoadCaseType.ImposedLoad, safety.p))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(4, ELoadCaseType.ImposedLoad, safety.p))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(5, ELoadCaseType.ImposedLoad, safety.p * safety.Psi(snow.s0(Distributedload.kN_m2))))
				
				comb = New LoadCombinationObjectTree(String.Format(
					"{2}*{0}*L1?{1}*L2?{1}*L3?{1}*L4?{1}*{3}*L5",
					safety.g.ToString(nf),
					safety.p.ToString(nf),
					0.89.ToString(nf),
					safety.Psi(snow.s0(Distributedload.kN_m2)).ToString(nf)),
					combRule)
				FemBearings.CombinationRules.Add(comb)
				
				combRule = New FentaVan.Calculation.LoadCombination
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentLoad, 0.89 * safety.g))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(2, ELoadCaseType.ImposedLoad, safety.p * 0.7))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(3, ELoadCaseType.ImposedLoad, safety.p * 0.7))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(4, ELoadCaseType.ImposedLoad, safety.p * 0.7))
				combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(5, ELoadCaseType.ImposedLoad, safety.p))
				
				comb = New LoadCombinationObjectTree(String.Format(
					"{3}*{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{2}*L4?{1}*L5",
					safety.g.ToString(nf),
					safety.p.ToString(nf),
					0.7.ToString(nf),
					0.89.ToString(nf)),
					combRule)
				FemBearings.CombinationRules.Add(comb)
			End If
		End If
	End Sub
	
End Class

#End Region

#Region "US"
''' <summary>
''' In this variant snow enters unfactored, and extra line loads that have a snow part join the snow
''' case. Its combinations are built by loops for any case count, not from fixed templates.
''' </summary>
<FemGenerationAttribute(1, "Case4", "US HIT2")>
Public Class Case4GenUSHIT2
	Inherits Case4GenDIN
	
	Public Sub New(serviceContainer As IServiceProvider)
		MyBase.New(serviceContainer)
	End Sub
	
	Public Overrides Sub LoadGen()
		MyBase.LoadGen()
		
		Dim lf As Integer
		Dim extraload As LoadsCase4To6 = Pos.Loads.GetComponent(Of LoadsCase4To6)
		Dim snow As SnowLoad = Pos.Loads.GetComponent(Of SnowLoad)
		
		' maxLF is recomputed after the base generation so the snow area load and every extra snow
		' line load share the new case number lf.
		FEM.SetMaxLoadCaseNumber()
		lf = FEM.maxLF + 1
		FemModeling.SetAreaLoad(lf, snow.s0(Distributedload.kN_m2), "Schneelast", "p")
		
		' Only entries whose snow value exceeds NullTolerance get a free line load, placed with
		' its direction, x, y and length l in metres and its snow value in kN/m, all on case lf.
		' An empty list leaves the snow case with just the area load.
		For i As Integer = 0 To extraload.ExtraLineLoadList.Count - 1
			If Math.Abs(extraload.ExtraLineLoadList(i).Snow(Lineload.kN_m)) > NullTolerance Then
				FemModeling.SetFreeLineLoad(lf,
				extraload.ExtraLineLoadList(i).Direction.ToString,
				extraload.ExtraLineLoadList(i).x(Linear.m),
				extraload.ExtraLineLoadList(i).y(Linear.m),
				extraload.ExtraLineLoadList(i).l(Linear.m),
				extraload.ExtraLineLoadList(i).Snow(Lineload.kN_m),
				False,
				"zusätzliche Linienlast",
				"exlsnow")
			End If
		Next
	End Sub
	
	''' <summary>
	''' Three combinations are produced: permanent load alone, imposed-leading with snow
	''' accompanying, and snow-leading with imposed accompanying. g, p and Snow come from
	''' PartialSafetyFactor_US.
	''' </summary>
	Public Overrides Sub CombiGen()
		Dim safety As PartialSafetyFactor_US = Pos.Loads.GetComponent(Of PartialSafetyFactor_US)
		Dim loads2_3 As LoadsCase2To3 = Pos.Loads.GetComponent(Of LoadsCase2To3)
		Dim comb As SellaVia.Calculation.LoadCombination
		Dim FemBearings As FemBearingList = FemBearingList.GetInstance()
		Dim combRule As ILoadCombination

		' The factor on case 1 is fixed at 1.4 here instead of being taken from safety.g.
		combRule = New FentaVan.Calculation.LoadCombination
		combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentLoad, 1.4))
		
		comb = New LoadCombinationObjectTree(String.Format(
			"{0}*L1",
			1.4.ToString(nf)),
			combRule)
		FemBearings.CombinationRules.Add(comb)
		
		' Cases 2 to maxLF−1 get p, and case maxLF gets Snow. When maxLF is 2 the loop body does
		' not run, and only case 2's Snow term follows case 1.
		combRule = New FentaVan.Calculation.LoadCombination
		combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentLoad, safety.g))
		For i As Integer = 2 To FEM.maxLF - 1
			combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(i, ELoadCaseType.ImposedLoad, safety.p))
		Next
		combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(FEM.maxLF, ELoadCaseType.ImposedLoad, safety.Snow))
		
		' The expression template is built to match the terms just added. For maxLF = 5 it becomes
		' "{0}*L1+{1}*(L2?L3?L4)?{2}*L5". The loop appends only plain text, because any brace
		' added here would be read by String.Format as a placeholder.
		Dim test As String
		test = "{0}*L1+{1}*(L2"
		For i As Integer = 3 To FEM.maxLF - 1
			test &= "?" & "L" & i.ToString
		Next
		test &= ")"
		test &= "?{2}*L" & FEM.maxLF.ToString
		
		comb = New LoadCombinationObjectTree(String.Format(
			test,
			safety.g.ToString(nf),
			safety.p.ToString(nf),
			safety.Snow.ToString(nf)),
			combRule)
		FemBearings.CombinationRules.Add(comb)
		
		' The roles swap here: case maxLF gets p, and cases 2 to maxLF−1 get Snow. The term for
		' maxLF is added second so the term order follows the expression text.
		combRule = New FentaVan.Calculation.LoadCombination
		combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentLoad, safety.g))
		combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(FEM.maxLF, ELoadCaseType.ImposedLoad, safety.p))
		For i As Integer = 2 To FEM.maxLF - 1
			combRule.SubLoadCaseTerms.Add(combRule.CreateNewLoadCaseTerm(i, ELoadCaseType.ImposedLoad, safety.Snow))
		Next
		
		' For maxLF = 5 this builds "{0}*L1?{1}*L5+{2}*(L2?L3?L4)". For maxLF = 4 it builds
		' "{0}*L1?{1}*L4+{2}*(L2?L3)".
		test = "{0}*L1?{1}*L" & FEM.maxLF.ToString & "+{2}*(L2"
		For i As Integer = 3 To FEM.maxLF - 1
			test &= "?" & "L" & i.ToString
		Next
		test &= ")"
		
		comb = New LoadCombinationObjectTree(String.Format(
			test,
			safety.g.ToString(nf),
			safety.p.ToString(nf),
			safety.Snow.ToString(nf)),
			combRule)
		FemBearings.CombinationRules.Add(comb)
		
	End Sub
	
End Class

#End Region
