' Adds US snow loads and load-combination rules on top of the DIN generator for this case. LoadGen
' lets the base class write its load cases, then appends two snow load cases that split the
' rectangular area at the bearing height or at mid-height, and attaches extra snow line loads.
' CombiGen then builds three factored combinations from the PSF factors and adds them to the
' shared FemBearingList, treating the two highest load-case numbers as a separate pair.
Imports FentaVan.Calculation
Imports FentaVan.Extensions
Imports SellaVia.Calculation
Imports SellaVia.FEM
Imports SellaVia.Measurement
Imports HIT.Project

''' <summary>
''' Only LoadGen and CombiGen are overridden; every other step comes from Case6GenDIN.
''' </summary>
<FemGenerationAttribute(1, "Case6", "US HIT2")>
Public Class Case6GenUSHIT2
    Inherits Case6GenDIN


    Public Sub New(serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)

    End Sub

    Public Overrides Sub LoadGen()
        MyBase.LoadGen()
        Dim SLoad As SnowLoad = Pos.Loads.GetComponent(Of SnowLoad)
        ' maxLF is refreshed after the base loads are written, so the snow cases li and li+1 get
        ' the next two free numbers.
        FEM.SetMaxLoadCaseNumber()
        Dim li As Integer = FEM.maxLF + 1

        ' The width is measured from node 1 to node nK - nKy + 1 and the height from node 1 to
        ' node nKy; if nodes run in columns of nKy, these are the first node of the last column
        ' and the top of the first column.
        Dim B As Double = FEM.Knoten(FEM.nK - FEM.nKy + 1).X - FEM.Knoten(1).X
        Dim H As Double = FEM.Knoten(FEM.nKy).Y - FEM.Knoten(1).Y

        Dim d_z As Double = 0.0R
        Dim x_z As Double = FEM.Knoten(1).X
        If FEFirstNodeBearingLeft > 0 Then d_z = FEM.Knoten(FEFirstNodeBearingLeft).Y - FEM.Knoten(1).Y
        ' A bearing offset above 0.1 splits the area at the bearing height; otherwise the split is
        ' at the mid-height node, so the two snow cases carry the full s0 over complementary
        ' strips.
        If d_z > 0.1 Then
            FemModeling.SetPartAreaLoad(li, SLoad.s0(Distributedload.kN_m2), x_z, 0.0R, x_z + B, d_z, "Schneelast", "p")
            FemModeling.SetPartAreaLoad(li + 1, SLoad.s0(Distributedload.kN_m2), x_z, d_z, x_z + B, H, "Schneelast", "p")
        Else
            ' Halves round away from zero, so nKy = 5 gives 2.5 and node 3, while nKy
            ' = 7 gives 3.5 and node 4.
            Dim h_z As Double = FEM.Knoten(Convert.ToInt32(Math.Round(FEM.nKy / 2.0R, MidpointRounding.AwayFromZero))).Y - FEM.Knoten(1).Y
            FemModeling.SetPartAreaLoad(li, SLoad.s0(Distributedload.kN_m2), x_z, 0.0R, x_z + B, h_z, "Schneelast", "p")
            FemModeling.SetPartAreaLoad(li + 1, SLoad.s0(Distributedload.kN_m2), x_z, h_z, x_z + B, H, "Schneelast", "p")
        End If
        ' zusätzliche Linien-Last
        For j As Integer = 0 To Loads.ExtraLineLoadList.Count - 1

            ' Extra snow line loads go only into case li, and entries whose snow value is within
            ' NullTolerance are skipped.
            If Math.Abs(Loads.ExtraLineLoadList(j).Snow(Lineload.kN_m)) > NullTolerance Then
                ' Linienlast
                FemModeling.SetFreeLineLoad(li, Loads.ExtraLineLoadList(j).Direction.ToString, Loads.ExtraLineLoadList(j).x(Linear.m), Loads.ExtraLineLoadList(j).y(Linear.m), Loads.ExtraLineLoadList(j).l(Linear.m), Loads.ExtraLineLoadList(j).Snow(Lineload.kN_m), False, "zusätzliche Linienlast", "exlsnow")
            End If
        Next
    End Sub

    Public Overrides Sub CombiGen()
        Dim PSF As PartialSafetyFactor_US = Pos.Loads.GetComponent(Of PartialSafetyFactor_US)
        Dim Lc23 As LoadsCase2To3 = Pos.Loads.GetComponent(Of LoadsCase2To3)
        Dim com As SellaVia.Calculation.LoadCombination
        Dim fbl As FemBearingList = FemBearingList.GetInstance

        Dim lc As ILoadCombination = New FentaVan.Calculation.LoadCombination
        ' The second CreateNewLoadCaseTerm argument is 0 for L1 and L2 and 1 for every other case
        ' in all three rules.
        lc.SubLoadCaseTerms.Add(lc.CreateNewLoadCaseTerm(1, 0, 1.4))
        lc.SubLoadCaseTerms.Add(lc.CreateNewLoadCaseTerm(2, 0, 1.4))
        com = New LoadCombinationObjectTree(String.Format("{0}*(L1+L2)", 1.4.ToString(nf)), lc)
        fbl.CombinationRules.Add(com)

        lc = New FentaVan.Calculation.LoadCombination
        lc.SubLoadCaseTerms.Add(lc.CreateNewLoadCaseTerm(1, 0, PSF.g))
        lc.SubLoadCaseTerms.Add(lc.CreateNewLoadCaseTerm(2, 0, PSF.g))
        For i As Integer = 3 To FEM.maxLF - 2
            lc.SubLoadCaseTerms.Add(lc.CreateNewLoadCaseTerm(i, 1, PSF.p))
        Next
        lc.SubLoadCaseTerms.Add(lc.CreateNewLoadCaseTerm(FEM.maxLF - 1, 1, PSF.Snow))
        lc.SubLoadCaseTerms.Add(lc.CreateNewLoadCaseTerm(FEM.maxLF, 1, PSF.Snow))
        ' With maxLF = 6 the text becomes {0}*(L1+L2)+{1}*(L3?L4)+{2}*(L5?L6); the cases from 3 to
        ' maxLF - 2 are joined by ? after the first one.
        Dim formula As String = "{0}*(L1+L2)+{1}*("
        For i As Integer = 3 To FEM.maxLF - 2
            If i > 3 Then
                formula = formula + "?L" + i.ToString
            Else
                formula = formula + "L" + i.ToString
            End If
        Next
        formula = formula + ")" + "+{2}*(L" + (FEM.maxLF - 1).ToString + "?L" + (FEM.maxLF).ToString + ")"
        com = New LoadCombinationObjectTree(String.Format(formula, PSF.g.ToString(nf), PSF.p.ToString(nf), PSF.Snow.ToString(nf)), lc)
        fbl.CombinationRules.Add(com)

        lc = New FentaVan.Calculation.LoadCombination
        lc.SubLoadCaseTerms.Add(lc.CreateNewLoadCaseTerm(1, 0, PSF.g))
        lc.SubLoadCaseTerms.Add(lc.CreateNewLoadCaseTerm(2, 0, PSF.g))
        ' The factors are swapped relative to the previous rule: PSF.p goes to the two highest
        ' cases and PSF.Snow to cases 3 to maxLF - 2, and the formula text is reordered to match.
        lc.SubLoadCaseTerms.Add(lc.CreateNewLoadCaseTerm(FEM.maxLF - 1, 1, PSF.p))
        lc.SubLoadCaseTerms.Add(lc.CreateNewLoadCaseTerm(FEM.maxLF, 1, PSF.p))
        For i As Integer = 3 To FEM.maxLF - 2
            lc.SubLoadCaseTerms.Add(lc.CreateNewLoadCaseTerm(i, 1, PSF.Snow))
        Next
        formula = "{0}*(L1+L2)+{1}*(L" + (FEM.maxLF - 1).ToString + "?L" + (FEM.maxLF).ToString + ")+{2}*("
        For i As Integer = 3 To FEM.maxLF - 2
            If i > 3 Then
                formula = formula + "?L" + i.ToString
            Else
                formula = formula + "L" + i.ToString
            End If
        Next
        formula = formula + ")"
        com = New LoadCombinationObjectTree(String.Format(formula, PSF.g.ToString(nf), PSF.p.ToString(nf), PSF.Snow.ToString(nf)), lc)
        fbl.CombinationRules.Add(com)

    End Sub

End Class
