' Extends the Case2GenDIN modeler for the NL variant. LoadGen adds three train line-load cases
' after the inherited loads, and CombiGen builds the NL combinations around them. CombiGen reads
' maxLF and treats the three highest case numbers as the train positions and cases 2 to maxLF − 3
' as the other variable loads, so it relies on those train cases being present. It inserts six
' combinations at positions 0 to 5 of the CombinationRules list from FemBearingList.GetInstance()
' and appends four combinations with every factor at 1.0. It then registers two combination
' groups.
Imports SellaVia.Calculation
Imports SellaVia.Math
Imports SellaVia.Container
Imports SellaVia.FEM
Imports SellaVia.Common
Imports HIT.Project
Imports FentaVan.Extensions
Imports FentaVan.Calculation
Imports SellaVia.Measurement
Imports HIT.Contract

''' <summary>
''' Definition Derived <b>FEM</b>-Modeler.<br></br>
''' Modeler for calculation of "2 Free supported on 2 edges" over Single-Structure-Slab.
''' </summary>
<FemGeneration(1, "Case2", "NL")>
Public Class Case2GenNL
    Inherits Case2GenDIN

#Region "Constructors"

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="servicecontainer">the FEMModeler-Servicecontainer to use externals</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal servicecontainer As IServiceProvider)
        MyBase.New(servicecontainer)
    End Sub

#End Region

#Region "Loading"

    ''' <summary>
    ''' Overridet <b>FEM</b>-Loads.<br></br>
    ''' Adds "Lastzug" step by step and in the middle of Slab.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub LoadGen()

        ' Base loads are generated first so that the train cases added below can be numbered after
        ' them.
        MyBase.LoadGen()

        Dim LoadsCase2to3 As LoadsCase2To3 = Pos.Loads.GetComponent(Of LoadsCase2To3)()
        Dim TrainLoad As LoadTrain = Pos.Loads.GetComponent(Of LoadTrain)()

        ' maxLF is refreshed here before it is read, so the train cases LLF to LLF + 2 start one
        ' above the value it reports. They are placed at offsets 0, (B − l)/2 and B − l along X,
        ' where B is the slab geometry's B in metres. Example: B = 6 m and l = 2 m gives offsets
        ' 0, 2 and 4 m. Taken as the load's start, this puts a 2 m load flush with one edge,
        ' centred, and flush with the other edge.
        Me.FEM.SetMaxLoadCaseNumber()

        'Lastzug
        Dim LLF As Integer = Me.FEM.maxLF + 1

        ' Slab Total Length
        Dim L1 As Double = Pos.Geometry.GetComponentObject(Of Case2SlabGeometrie)().B(Linear.m)


        ' Axle a
        FemModeling.SetFreeLineLoad(LLF, "X", 0, TrainLoad.a(Linear.m), TrainLoad.l(Linear.m), TrainLoad.q(Lineload.kN_m), False, "Lastzug", "LT")

        ' Axle 1/2a
        FemModeling.SetFreeLineLoad(LLF + 1, "X", (L1 - TrainLoad.l(Linear.m)) / 2, TrainLoad.a(Linear.m), TrainLoad.l(Linear.m), TrainLoad.q(Lineload.kN_m), False, "Lastzug", "LT")

        ' Axle L1-a
        FemModeling.SetFreeLineLoad(LLF + 2, "X", L1 - TrainLoad.l(Linear.m), TrainLoad.a(Linear.m), TrainLoad.l(Linear.m), TrainLoad.q(Lineload.kN_m), False, "Lastzug", "LT")

    End Sub

#End Region

#Region "Combination"

    ''' <summary>
    ''' Overriden Load-Combinations
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub CombiGen()

        ' Uses the NL partial safety factors; g, p, gg and mf are the only factors taken from it.
        Dim PSFactors As PartialSafetyFactor_NL = Pos.Loads.GetComponent(Of PartialSafetyFactor_NL)()
        Dim LoadsCase2to3 As LoadsCase2To3 = Pos.Loads.GetComponent(Of LoadsCase2To3)()
        Dim ld As SellaVia.Calculation.LoadCombination

        Dim FBRoot As FemBearingList = FemBearingList.GetInstance()

        ' Assumes the three train cases are the highest numbers, so they are maxTF, maxTF + 1 and
        ' maxTF + 2 = maxLF.
        Dim maxTF As Integer = Me.FEM.maxLF - 2
        Dim LCF As String = String.Empty

        ' Builds the label template for cases 2 to maxLF − 3. With maxLF = 5 only case 2 remains
        ' besides the train cases. With maxLF = 8 the loop adds L3, L4 and L5, giving
        ' {0}*L1+{1}*(L2?L3?L4?L5).
        If Me.FEM.maxLF = 5 Then
            LCF = "{0}*L1?{1}*L2"
        Else
            LCF = "{0}*L1+{1}*(L2"
            For i As Integer = 3 To Me.FEM.maxLF - 3
                LCF += "?L" + i.ToString()
            Next
            LCF += ")"
        End If


        Dim LoadCase As ILoadCombination


        'LF01
        LoadCase = New FentaVan.Calculation.LoadCombination
        LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, PSFactors.g))
        ' The loop bounds match the template, so the term count and the label stay in step: one
        ' Variable term per case from 2 to maxLF − 3, all at p.
        For i As Integer = 2 To Me.FEM.maxLF - 3
            LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(i, ELoadCaseType.Variable, PSFactors.p))
        Next

        ld = New LoadCombinationObjectTree(String.Format(LCF, PSFactors.g.ToString(nf), PSFactors.p.ToString(nf)), LoadCase)
        ' The six Insert calls fill positions 0 to 5 in order, ahead of rules already in the list.
        ' Each index is valid only because the earlier inserts have already run, so their order
        ' must be kept. The Add calls put the all-1.0 counterparts at the end.
        FBRoot.CombinationRules.Insert(0, ld)

        'LF02
        LoadCase = New FentaVan.Calculation.LoadCombination
        LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.0))
        For i As Integer = 2 To Me.FEM.maxLF - 3
            LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(i, ELoadCaseType.Variable, PSFactors.p))
        Next

        ld = New LoadCombinationObjectTree(String.Format(LCF, 1.0.ToString(nf), PSFactors.p.ToString(nf)), LoadCase)
        FBRoot.CombinationRules.Insert(1, ld)

        ' CFM added p
        LoadCase = New FentaVan.Calculation.LoadCombination
        ' Counterpart of LF01 and LF02 with every factor at 1.0, appended rather than inserted.
        LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.0))
        For i As Integer = 2 To Me.FEM.maxLF - 3
            LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(i, ELoadCaseType.Variable, 1.0))
        Next

        ld = New LoadCombinationObjectTree(String.Format(LCF, 1.0.ToString(nf), 1.0.ToString(nf)), LoadCase)
        FBRoot.CombinationRules.Add(ld)

        'LF With increase of the dead weight
        LoadCase = New FentaVan.Calculation.LoadCombination
        ' Only case 1 enters, scaled by gg; its 1.0 counterpart follows at the end of the list.
        LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, PSFactors.gg))
        ld = New LoadCombinationObjectTree(String.Format("{0}*L1", PSFactors.gg.ToString(nf)), LoadCase)
        FBRoot.CombinationRules.Insert(2, ld)

        'LF With increase of the dead weight
        LoadCase = New FentaVan.Calculation.LoadCombination
        LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.0))
        ld = New LoadCombinationObjectTree(String.Format("{0}*L1", 1.0.ToString(nf)), LoadCase)
        FBRoot.CombinationRules.Add(ld)

        'LF03
        LoadCase = New FentaVan.Calculation.LoadCombination
        LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, PSFactors.g))
        ' The train positions are added as VariableWithDominantLeadingFactor terms, and the label
        ' groups them with | instead of the ? used in the other labels.
        LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(maxTF, ELoadCaseType.VariableWithDominantLeadingFactor, PSFactors.p))      '0.7*q impact
        LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(maxTF + 1, ELoadCaseType.VariableWithDominantLeadingFactor, PSFactors.p))      '0.7*q impact
        LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(maxTF + 2, ELoadCaseType.VariableWithDominantLeadingFactor, PSFactors.p))      '0.7*q impact

        ld = New LoadCombinationObjectTree(String.Format("{0}*L1+{1}*(L{2}|L{3}|L{4})", PSFactors.g.ToString(nf), PSFactors.p.ToString(nf), maxTF.ToString(), (maxTF + 1).ToString, (maxTF + 2).ToString), LoadCase)
        FBRoot.CombinationRules.Insert(3, ld)


        LoadCase = New FentaVan.Calculation.LoadCombination
        LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.0))
        LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(maxTF, ELoadCaseType.VariableWithDominantLeadingFactor, PSFactors.p))      '0.7*q impact
        LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(maxTF + 1, ELoadCaseType.VariableWithDominantLeadingFactor, PSFactors.p))      '0.7*q impact
        LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(maxTF + 2, ELoadCaseType.VariableWithDominantLeadingFactor, PSFactors.p))      '0.7*q impact

        ld = New LoadCombinationObjectTree(String.Format("{0}*L1+{1}*(L{2}|L{3}|L{4})", 1.0.ToString(nf), PSFactors.p.ToString(nf), maxTF.ToString(), (maxTF + 1).ToString, (maxTF + 2).ToString), LoadCase)
        FBRoot.CombinationRules.Insert(4, ld)


        ' CFM added p full
        LoadCase = New FentaVan.Calculation.LoadCombination
        LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.0))
        ' Full-factor variant of the train combination, appended at the end rather than inserted.
        LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(maxTF, ELoadCaseType.VariableWithDominantLeadingFactor, 1))      '0.7*q impact
        LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(maxTF + 1, ELoadCaseType.VariableWithDominantLeadingFactor, 1))      '0.7*q impact
        LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(maxTF + 2, ELoadCaseType.VariableWithDominantLeadingFactor, 1))      '0.7*q impact

        ld = New LoadCombinationObjectTree(String.Format("{0}*L1+{1}*(L{2}|L{3}|L{4})", 1.0.ToString(nf), 1.0.ToString(nf), maxTF.ToString(), (maxTF + 1).ToString, (maxTF + 2).ToString), LoadCase)
        FBRoot.CombinationRules.Add(ld)


        'LF04
        LoadCase = New FentaVan.Calculation.LoadCombination
        LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.0))
        ' Only cases 1 and 2 enter, with case 2 scaled by mf; the train cases are not part of this
        ' pair.
        LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, PSFactors.mf))
        ld = New LoadCombinationObjectTree(String.Format("L1?{0}*L2", PSFactors.mf.ToString(nf)), LoadCase)
        FBRoot.CombinationRules.Insert(5, ld)

        ' CFM added mf
        LoadCase = New FentaVan.Calculation.LoadCombination
        LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.0))
        LoadCase.SubLoadCaseTerms.Add(LoadCase.CreateNewLoadCaseTerm(2, ELoadCaseType.Variable, 1.0))
        ld = New LoadCombinationObjectTree(String.Format("L1?{0}*L2", 1.0.ToString(nf)), LoadCase)
        FBRoot.CombinationRules.Add(ld)


        'SLSfrq
        Dim LCG1 As List(Of Integer) = New List(Of Integer)
        Dim LCG2 As List(Of Integer) = New List(Of Integer)


        Dim l As Integer = 0
        ' The loop runs l = 0 to 5. LCG1 becomes 0, 1, 2, 3, 4, 5, and LCG2, filled only while l <
        ' 4, becomes 6, 7, 8, 9.
        Do
            LCG1.Add(l)
            If l < 4 Then LCG2.Add(6 + l)
            l += 1
        Loop While l < 6


        Dim LG As List(Of Integer)

        ' LCG1's entries 0 to 5 match the positions filled by the six Insert calls above.
        LG = LCG1 'Für die Lastfälle 1-6
        FBRoot.CombinationGroups.Add(LG)

        LG = LCG2
        FBRoot.CombinationGroups.Add(LG)


    End Sub

#End Region

End Class
