' Extends the Case6 DIN generator with a load train placed at three positions along X, and with
' its own set of load combinations. LoadGen runs the base generation first. It then adds three
' load cases numbered just above the current highest number, each carrying the same line load.
' CombiGen reads the NL partial safety factors and fills the shared bearing list with nine
' combination rules, then splits them into two index groups. Every load-case number CombiGen uses
' comes from FEM.maxLF, so its result depends on which load cases exist when it runs.
Imports SellaVia.Calculation
Imports FentaVan.Calculation
Imports System.Drawing
Imports SellaVia.Measurement
Imports SellaVia.FEM
Imports SellaVia.Math
Imports HIT.Project

#Region "FEM_Gen"

<FemGeneration(1, "Case6", "NL")>
Public Class Case6GenNL
    Inherits Case6GenDIN

    Sub New(serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    Public Overrides Sub LoadGen()
        MyBase.LoadGen()

        Dim _LoadTrain As LoadTrain = Pos.Loads.GetComponent(Of LoadTrain)()

        ' The maximum must be refreshed before maxLF is read, so the new cases start above every
        ' existing one; with maxLF = 5 the three load-train cases become 6, 7 and 8.
        FEM.SetMaxLoadCaseNumber()
        Dim LoadCaseNumber As Integer = FEM.maxLF + 1
        Dim _Slab As Case2SlabGeometrie = Pos.Geometry.GetComponent(Of Case2SlabGeometrie)()

        ' Model length in X is the X of node nKy*(nKx-1)+1 minus that of node 1; for example nKx =
        ' 11 and nKy = 5 compare node 51 with node 1.
        Dim Lx As Double = FEM.Knoten(FEM.nKy * (FEM.nKx - 1) + 1).X - FEM.Knoten(1).X

        ' First position: the load of length l starts at X = 0.
        FemModeling.SetFreeLineLoad(LoadCaseNumber, "X", 0, _LoadTrain.a(Linear.m), _LoadTrain.l(Linear.m), _LoadTrain.q(Lineload.kN_m), False, "Lastzug", "LT")
        ' Second position centres the load: with Lx = 10 and l = 4 it starts at 3 and ends at 7.
        FemModeling.SetFreeLineLoad(LoadCaseNumber + 1, "X", (Lx - _LoadTrain.l(Linear.m)) / 2, _LoadTrain.a(Linear.m), _LoadTrain.l(Linear.m), _LoadTrain.q(Lineload.kN_m), False, "Lastzug", "LT")
        ' Third position puts the load's end on Lx: with Lx = 10 and l = 4 it spans 6 to 10. If l
        ' exceeds Lx, the second and third start positions become negative.
        FemModeling.SetFreeLineLoad(LoadCaseNumber + 2, "X", Lx - _LoadTrain.l(Linear.m), _LoadTrain.a(Linear.m), _LoadTrain.l(Linear.m), _LoadTrain.q(Lineload.kN_m), False, "Lastzug", "LT")

    End Sub


    ''' <summary>
    ''' Does not call MyBase.CombiGen. Rules are inserted at fixed indices or appended, so their
    ''' final order depends on what the bearing list already holds. If it starts empty, the six
    ''' factored rules end at indices 0 to 5 and the three unfactored ones at 6 to 8, which matches
    ''' the groups built at the end.
    ''' </summary>
    Public Overrides Sub CombiGen()
        Dim psf As PartialSafetyFactor_NL = Pos.Loads.GetComponent(Of PartialSafetyFactor_NL)()
        'LC1 Eigengewicht g
        'LC2 Eigengewicht g
        'LC3-last G(eta) LCM,it LCM=19 in example

        Dim _Combi As FentaVan.Calculation.ILoadCombination
        Dim _LoadCombination As SellaVia.Calculation.LoadCombination
        Dim _BearingList As FemBearingList = FemBearingList.GetInstance

        ' With maxLF = 8, LCM is 6, and the horizontal terms below use cases 6 to 11, that is
        ' maxLF-2 up to maxLF+3.
        Dim LCM As Integer = FEM.maxLF - 2
        ' The rule text keeps {0} for the permanent factor and {1} for the variable factor, so
        ' each combination below can fill it with its own factors.
        Dim LCMRule As String = "{0}*(L1+L2)+{1}*("

        For Itr As Integer = 3 To FEM.maxLF - 3
            If Itr = 3 Then
                LCMRule += "L" & Itr.ToString
            Else
                ' Cases 3 to maxLF-3 are joined with '?'. With maxLF = 8 the text becomes
                ' "{0}*(L1+L2)+{1}*(L3?L4?L5)". When maxLF is below 6 the loop does not run and
                ' the brackets stay empty.
                LCMRule += "?L" & Itr.ToString
            End If
        Next
        LCMRule += ")"

        ' Design rule: g on both permanent cases and p on every case from 3 to maxLF-3; it is
        ' inserted at index 0.
        _Combi = New FentaVan.Calculation.LoadCombination()
        ' If psf is Nothing, DirectCast returns Nothing and the .g access throws.
        _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentLoadG, DirectCast(psf, PartialSafetyFactor_gp).g))
        _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(2, ELoadCaseType.PermanentLoadG, DirectCast(psf, PartialSafetyFactor_gp).g))
        For iLC = 3 To FEM.maxLF - 3
            _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(iLC, ELoadCaseType.IntrinsicTransientLoadQ, DirectCast(psf, PartialSafetyFactor_gp).p))
        Next
        _LoadCombination = New LoadCombinationObjectTree(String.Format(LCMRule, DirectCast(psf, PartialSafetyFactor_gp).g.ToString(nf), DirectCast(psf, PartialSafetyFactor_gp).p.ToString(nf)), _Combi)
        _BearingList.CombinationRules.Insert(0, _LoadCombination)

        ' Same cases with every factor 1; appended at the end.
        _Combi = New FentaVan.Calculation.LoadCombination
        _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentLoadG, 1))
        _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(2, ELoadCaseType.PermanentLoadG, 1))
        For iLC = 3 To FEM.maxLF - 3
            _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(iLC, ELoadCaseType.IntrinsicTransientLoadQ, 1))
        Next
        _LoadCombination = New LoadCombinationObjectTree(String.Format(LCMRule, (1.0).ToString(nf), (1.0).ToString(nf)), _Combi)
        _BearingList.CombinationRules.Add(_LoadCombination)

        ' Permanent cases unfactored, variable cases factored by p; inserted at index 1.
        _Combi = New FentaVan.Calculation.LoadCombination
        _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentLoadG, 1))
        _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(2, ELoadCaseType.PermanentLoadG, 1))
        For iLC = 3 To FEM.maxLF - 3
            _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(iLC, ELoadCaseType.IntrinsicTransientLoadQ, DirectCast(psf, PartialSafetyFactor_gp).p))
        Next
        _LoadCombination = New LoadCombinationObjectTree(String.Format(LCMRule, (1.0).ToString(nf), DirectCast(psf, PartialSafetyFactor_gp).p.ToString(nf)), _Combi)
        _BearingList.CombinationRules.Insert(1, _LoadCombination)


        'LC2 in 2 single areas (g*gg)g
        _Combi = New FentaVan.Calculation.LoadCombination
        ' Permanent cases only, both scaled by gg; inserted at index 2.
        _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentLoadG, psf.gg))
        _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(2, ELoadCaseType.PermanentLoadG, psf.gg))

        _LoadCombination = New LoadCombinationObjectTree(String.Format("{0}*(L1+L2)", psf.gg.ToString(nf)), _Combi)
        _BearingList.CombinationRules.Insert(2, _LoadCombination)

        'Add singleArea 
        _Combi = New FentaVan.Calculation.LoadCombination
        ' Permanent cases only, unfactored; appended.
        _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentLoadG, 1))
        _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(2, ELoadCaseType.PermanentLoadG, 1))

        _LoadCombination = New LoadCombinationObjectTree(String.Format("{0}*(L1+L2)", (1.0).ToString(nf)), _Combi)
        _BearingList.CombinationRules.Add(_LoadCombination)


        'LC3-last in One Area G +_Eta.p
        _Combi = New FentaVan.Calculation.LoadCombination
        ' Only case 1 is scaled by gg while case 2 keeps factor 1; inserted at index 3.
        _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentLoadG, psf.gg))
        _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(2, ELoadCaseType.PermanentLoadG, 1))
        _LoadCombination = New LoadCombinationObjectTree(String.Format("{0}*L1+L2", psf.gg.ToString(nf)), _Combi)
        _BearingList.CombinationRules.Insert(3, _LoadCombination)


        'LC3-last in One Area G +_Eta.p
        _Combi = New FentaVan.Calculation.LoadCombination
        ' Adds six horizontal terms, LCM to LCM+5, all factored by p. The rule text names only
        ' LCM, LCM+1 and LCM+2, joined by '|'. Inserted at index 4.
        _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentLoadG, DirectCast(psf, PartialSafetyFactor_gp).g))
        _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(2, ELoadCaseType.PermanentLoadG, DirectCast(psf, PartialSafetyFactor_gp).g))
        _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(LCM, ELoadCaseType.HorizontalLoad, DirectCast(psf, PartialSafetyFactor_gp).p))
        _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(LCM + 1, ELoadCaseType.HorizontalLoad, DirectCast(psf, PartialSafetyFactor_gp).p))
        _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(LCM + 2, ELoadCaseType.HorizontalLoad, DirectCast(psf, PartialSafetyFactor_gp).p))
        'Now the last 3 load cases
        _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(LCM + 3, ELoadCaseType.HorizontalLoad, DirectCast(psf, PartialSafetyFactor_gp).p))
        _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(LCM + 4, ELoadCaseType.HorizontalLoad, DirectCast(psf, PartialSafetyFactor_gp).p))
        _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(LCM + 5, ELoadCaseType.HorizontalLoad, DirectCast(psf, PartialSafetyFactor_gp).p))
        _LoadCombination = New LoadCombinationObjectTree(String.Format("{0}*(L1+L2)+{1}*(L{2}|L{3}|L{4})", DirectCast(psf, PartialSafetyFactor_gp).g.ToString(nf), DirectCast(psf, PartialSafetyFactor_gp).p.ToString(nf), LCM.ToString(), (LCM + 1).ToString, (LCM + 2).ToString), _Combi)
        _BearingList.CombinationRules.Insert(4, _LoadCombination)


        'LC3-last in One Area g +_Eta.p   =>多个包之间的组合
        _Combi = New FentaVan.Calculation.LoadCombination
        ' Unfactored version of the horizontal rule; appended.
        _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentLoadG, 1))
        _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(2, ELoadCaseType.PermanentLoadG, 1))

        _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(LCM, ELoadCaseType.HorizontalLoad, 1))
        _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(LCM + 1, ELoadCaseType.HorizontalLoad, 1))
        _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(LCM + 2, ELoadCaseType.HorizontalLoad, 1))
        'Now the last 3 load cases
        _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(LCM + 3, ELoadCaseType.HorizontalLoad, 1))
        _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(LCM + 4, ELoadCaseType.HorizontalLoad, 1))
        _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(LCM + 5, ELoadCaseType.HorizontalLoad, 1))

        _LoadCombination = New LoadCombinationObjectTree(String.Format("{0}*(L1+L2)+{1}*(L{2}|L{3}|L{4})", (1.0).ToString(nf), (1.0).ToString(nf), LCM.ToString(), (LCM + 1).ToString, (LCM + 2).ToString), _Combi)
        _BearingList.CombinationRules.Add(_LoadCombination)

        'LC3-last in One Area g +_Eta.p
        _Combi = New FentaVan.Calculation.LoadCombination
        ' Permanent cases unfactored, horizontal cases scaled by p; inserted at index 5.
        _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(1, ELoadCaseType.PermanentLoadG, 1))
        _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(2, ELoadCaseType.PermanentLoadG, 1))

        _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(LCM, ELoadCaseType.HorizontalLoad, DirectCast(psf, PartialSafetyFactor_gp).p))
        _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(LCM + 1, ELoadCaseType.HorizontalLoad, DirectCast(psf, PartialSafetyFactor_gp).p))
        _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(LCM + 2, ELoadCaseType.HorizontalLoad, DirectCast(psf, PartialSafetyFactor_gp).p))
        'Now the last 3 load cases
        _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(LCM + 3, ELoadCaseType.HorizontalLoad, DirectCast(psf, PartialSafetyFactor_gp).p))
        _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(LCM + 4, ELoadCaseType.HorizontalLoad, DirectCast(psf, PartialSafetyFactor_gp).p))
        _Combi.SubLoadCaseTerms.Add(_Combi.CreateNewLoadCaseTerm(LCM + 5, ELoadCaseType.HorizontalLoad, DirectCast(psf, PartialSafetyFactor_gp).p))

        _LoadCombination = New LoadCombinationObjectTree(String.Format("{0}*(L1+L2)+{1}*(L{2}|L{3}|L{4})", (1.0).ToString(nf), DirectCast(psf, PartialSafetyFactor_gp).p.ToString(nf), LCM.ToString(), (LCM + 1).ToString, (LCM + 2).ToString), _Combi)
        ' Traced from an empty list, the order ends as: the rules inserted at 0, 1, 2, 3, 4 and 5,
        ' then the three appended rules in the order they were added. Each later insert shifts the
        ' appended rules one place to the right.
        _BearingList.CombinationRules.Insert(5, _LoadCombination)

        'Group
        Dim _f1 As List(Of Integer) = New List(Of Integer)
        Dim _f2 As List(Of Integer) = New List(Of Integer)
        ' Group one holds indices 0 to 5 (the inserted rules) and group two holds 6, 7 and 8 (the
        ' appended rules). These indices match that split only when the list started empty.
        For _i As Integer = 0 To 5
            _f1.Add(_i)
        Next
        _f2.Add(6)
        _f2.Add(7)
        _f2.Add(8)
        _BearingList.CombinationGroups.Add(_f1)
        _BearingList.CombinationGroups.Add(_f2)
    End Sub
End Class

#End Region
