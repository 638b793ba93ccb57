' Builds the load cases and load combinations for the US HIT2 variant of Case 2 on top of
' Case2GenDIN. LoadGen appends one snow case after the base cases, holding the unscaled area snow
' load and any extra snow line loads. CombiGen treats case 1 as permanent, the last case maxLF as
' snow, and the cases between them as variable. It builds each formula string in a loop so that it
' fits any case count, and appends every rule to the shared FemBearingList.
Imports System.Math
Imports FentaVan.Calculation
Imports SellaVia.Calculation
Imports SellaVia.FEM
Imports HIT.Project
Imports HIT.Project.HITProjectTools
Imports SellaVia.Measurement

<FemGeneration(1, "Case2", "US HIT2")>
Public Class Case2GenUSHIT2
    Inherits Case2GenDIN

    Public Sub New(serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    Public Overrides Sub LoadGen()

        MyBase.LoadGen()

        Dim LoadsCase2to3 As LoadsCase2To3 = Pos.Loads.GetComponent(Of LoadsCase2To3)
        Dim snowLoad As SnowLoad = Pos.Loads.GetComponent(Of SnowLoad)

        FEM.SetMaxLoadCaseNumber()

        Dim lf As Integer = FEM.maxLF + 1  'Schneelast

        ' Unlike the Swedish variant, s0 goes in without a shape factor.
        SetAreaLoad(lf, snowLoad.s0(Distributedload.kN_m2), "Schneelast", "p")

        '-----------------------------------------------------------------------------------------
        'z-Zusatzlinienlasten
        '-----------------------------------------------------------------------------------------
        For i As Integer = 0 To LoadsCase2to3.ExtraLineLoadList.Count - 1
            ' Only extra line loads with a nonzero snow value are added, and all of them share the
            ' snow case lf.
            If Abs(LoadsCase2to3.ExtraLineLoadList(i).Snow(Lineload.kN_m)) > NullTolerance Then

                SetFreeLineLoad(lf, LoadsCase2to3.ExtraLineLoadList(i).Direction.ToString,
                                LoadsCase2to3.ExtraLineLoadList(i).x(Linear.m),
                                LoadsCase2to3.ExtraLineLoadList(i).y(Linear.m),
                                LoadsCase2to3.ExtraLineLoadList(i).l(Linear.m),
                                LoadsCase2to3.ExtraLineLoadList(i).Snow(Lineload.kN_m),
                                False, "zusätzliche Linienlast", "exlsnow")
            End If
        Next

    End Sub

    Public Overrides Sub CombiGen()
        Dim partials As PartialSafetyFactor_US = Pos.Loads.GetComponent(Of PartialSafetyFactor_US)
        Dim LoadsCase2to3 As LoadsCase2To3 = Pos.Loads.GetComponent(Of LoadsCase2To3)

        Dim kombinationRule As SellaVia.Calculation.LoadCombination
        Dim FB As FemBearingList = FemBearingList.GetInstance

        Dim LC As FentaVan.Calculation.ILoadCombination

        LC = New FentaVan.Calculation.LoadCombination
        ' First rule: permanent load alone at 1.4.
        LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(1, ELoadCaseType.Normal, 1.4))
        kombinationRule = New LoadCombinationObjectTree(String.Format("{0}*L1", 1.4.ToString(nf)), LC)
        FB.CombinationRules.Add(kombinationRule)

        LC = New FentaVan.Calculation.LoadCombination
        LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(1, ELoadCaseType.Normal, partials.g))
        ' Variable cases 2 to maxLF−1 get p and the last case gets the Snow factor.
        For i As Integer = 2 To Me.FEM.maxLF - 1
            LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(i, ELoadCaseType.Variable, partials.p))
        Next
        LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(Me.FEM.maxLF, ELoadCaseType.Variable, partials.Snow))

        Dim str2 As String = String.Empty
        ' For maxLF 5 the finished string is "{0}*L1+{1}*(L2?L3?L4)?{2}*L5"; for maxLF 3 it is
        ' "{0}*L1?{1}*L2?{2}*L3".
        If Me.FEM.maxLF = 3 Then
            str2 = "{0}*L1?{1}*L2"
        Else
            str2 = "{0}*L1+{1}*(L2"
            For i As Integer = 3 To Me.FEM.maxLF - 1
                str2 &= "?L" & i.ToString
            Next
            str2 &= ")"
        End If

        kombinationRule = New LoadCombinationObjectTree(String.Format(str2 & "?{2}*L" & Me.FEM.maxLF.ToString, _
                                                          partials.g.ToString(nf), partials.p.ToString(nf), partials.Snow.ToString(nf)), LC)
        FB.CombinationRules.Add(kombinationRule)

        'Die einzelne Last als leit
        LC = New FentaVan.Calculation.LoadCombination
        ' Roles swap here: the last case gets p and cases 2 to maxLF−1 get the Snow factor. The
        ' string lists the last case right after L1 for the same reason.
        LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(1, ELoadCaseType.Normal, partials.g))
        LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(Me.FEM.maxLF, ELoadCaseType.Variable, partials.p))
        For i As Integer = 2 To Me.FEM.maxLF - 1
            LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(i, ELoadCaseType.Variable, partials.Snow))
        Next
        str2 = String.Empty
        If Me.FEM.maxLF = 3 Then
            str2 = "{0}*L1?{1}*L3?{2}*L2"
        Else
            str2 = "{0}*L1?{1}*L" & Me.FEM.maxLF.ToString & "+{2}*(L2"
            For i As Integer = 3 To Me.FEM.maxLF - 1
                str2 &= "?L" & i.ToString
            Next
            str2 &= ")"
        End If
        kombinationRule = New LoadCombinationObjectTree(String.Format(str2, _
                partials.g.ToString(nf), partials.p.ToString(nf), partials.Snow.ToString(nf)), LC)
        FB.CombinationRules.Add(kombinationRule)

        LC = New FentaVan.Calculation.LoadCombination
        ' No term exists for the last case, so the formula below stops at L(maxLF−1) and passes
        ' only two arguments.
        LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(1, ELoadCaseType.Normal, 1))
        For i As Integer = 2 To Me.FEM.maxLF - 1
            LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(i, ELoadCaseType.Variable, 0.5))
        Next
        str2 = String.Empty
        If Me.FEM.maxLF = 3 Then
            str2 = "{0}*L1?{1}*L2"
        Else
            str2 = "{0}*L1+{1}*(L2"
            For i As Integer = 3 To Me.FEM.maxLF - 1
                str2 &= "?L" & i.ToString
            Next
            str2 &= ")"
        End If
        kombinationRule = New LoadCombinationObjectTree(String.Format(str2, 1.ToString(nf), 0.5.ToString(nf)), LC)
        FB.CombinationRules.Add(kombinationRule)

    End Sub

End Class
