' Adds two snow load cases to a plate model and registers design load combinations for the bearing
' results. LoadGen runs the base generation first, then appends two area snow loads numbered after
' the highest existing load case, splitting the plate along Y at a wall bearing line or at the
' middle node row. CombiGen replaces combination building: it reads FEM.maxLF and whether the
' moment mR is non-zero, and from them decides how many cases are ordinary live loads. It then
' adds three combinations to the shared bearing list. In every branch the last two case numbers
' get the snow-dependent factor Psi, matching the two cases LoadGen appends.
Imports FentaVan.Calculation
Imports FentaVan.Extensions
Imports SellaVia.Calculation
Imports SellaVia.Common
Imports SellaVia.FEM
Imports SellaVia.Math
Imports SellaVia.Math.Extensions
Imports SellaVia.Measurement
Imports HIT.Project

''' <summary>
''' Generator registered through FemGenerationAttribute. It takes its model, positions and helpers
''' from the base class and overrides only snow load generation and combination building.
''' </summary>
<FemGenerationAttribute(1, "Case3", "SWE EC2 HIT2")> Public Class Case3GenSWEEC2
    Inherits Case3GenDIN

    ''' <summary>
    ''' Passes the service container straight to the base constructor; no state of its own is set
    ''' up.
    ''' </summary>
    Public Sub New(serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub


    ''' <summary>
    ''' Produces exactly two new load cases, LCArea and LCArea + 1, with the same intensity. They
    ''' differ only in the Y strip of the plate they cover.
    ''' </summary>
    Public Overrides Sub LoadGen()

        ' Runs before the maximum case number is read, so the snow cases are numbered after every
        ' case the base class creates.
        MyBase.LoadGen()
        'LoadCase 3 Schneelast  nach Geometrie aufteilen

        Dim LC3 As LoadsCase2To3 = Pos.Loads.GetComponent(Of LoadsCase2To3)
        ' First of two consecutive new case numbers. For example, if the base produced cases 1 to
        ' 4, FEM.maxLF is 4 and the snow cases become 5 and 6.
        Dim LCArea As Integer
        ' s0 is read in kN/m2 and scaled by PSFSWE.MueSnow below, so both strips carry MueSnow *
        ' s0.
        Dim SnLoad As SnowLoad = Pos.Loads.GetComponent(Of SnowLoad)

        ' maxLF is read after this call, so LCArea is based on the current case count and not on a
        ' stale value.
        FEM.SetMaxLoadCaseNumber()
        LCArea = FEM.maxLF + 1

        Dim PSFSWE As PartialSafetyFactor_SWE = Pos.Loads.GetComponent(Of PartialSafetyFactor_SWE)

        Dim LenghtX, LenghtY, UR, OL, WallBearingLine As Double

        ' Indexing assumes nodes are numbered column by column with nKy nodes per column. Node nK
        ' - nKy + 1 then starts the last column. For example, nK = 20 and nKy = 5 measure from
        ' node 1 to node 16.
        LenghtX = FEM.Knoten(FEM.nK - FEM.nKy + 1).X - FEM.Knoten(1).X
        ' Node nKy is the last node of the first column, so this is the total Y extent of the
        ' mesh.
        LenghtY = FEM.Knoten(FEM.nKy).Y - FEM.Knoten(1).Y

        ' Stays 0 when no left bearing node is set, which forces the middle-node split below.
        WallBearingLine = 0.0
        ' X start of both strips. Each strip runs from OL to OL + LenghtX, the full width of the
        ' plate.
        OL = FEM.Knoten(1).X

        ' A positive value is taken as a node index. The split line is that node's Y offset from
        ' node 1.
        If FEFirstNodeBearingLeft > 0 Then
            WallBearingLine = FEM.Knoten(FEFirstNodeBearingLeft).Y - FEM.Knoten(1).Y
        End If

        ' Split lines of 0.1 or less, including the unset case, fall back to splitting at the
        ' middle node row.
        If WallBearingLine > 0.1 Then

            ' The lower strip, Y from 0 up to the wall line, goes to LCArea. The upper strip, from
            ' the wall line to LenghtY, goes to LCArea + 1, so the two cases meet without overlap.
            FemModeling.SetPartAreaLoad(LCArea, PSFSWE.MueSnow * SnLoad.s0(Distributedload.kN_m2), OL, 0.0, OL + LenghtX, WallBearingLine, "Schneelast", "p")
            FemModeling.SetPartAreaLoad(LCArea + 1, PSFSWE.MueSnow * SnLoad.s0(Distributedload.kN_m2), OL, WallBearingLine, OL + LenghtX, LenghtY, "Schneelast", "p")

        Else
            ' Halves round away from zero, so nKy = 5 gives node 3 and nKy = 7 gives
            ' node 4, the middle node of the first column.
            UR = FEM.Knoten(System.Convert.ToInt32(System.Math.Round(FEM.nKy / 2, MidpointRounding.AwayFromZero))).Y
            ' UR is the absolute Y of the middle node, not an offset from node 1. The two strips
            ' again meet at UR and together cover Y from 0 to LenghtY.
            FemModeling.SetPartAreaLoad(LCArea, PSFSWE.MueSnow * SnLoad.s0(Distributedload.kN_m2), OL, 0.0, OL + LenghtX, UR, "Schneelast", "p")
            FemModeling.SetPartAreaLoad(LCArea + 1, PSFSWE.MueSnow * SnLoad.s0(Distributedload.kN_m2), OL, UR, OL + LenghtX, LenghtY, "Schneelast", "p")

        End If

    End Sub


    ''' <summary>
    ''' Does not call the base CombiGen; only the combinations added here reach the bearing list. If
    ''' maxLF matches none of the tested values, nothing is added.
    ''' </summary>
    Public Overrides Sub CombiGen()

        ' Factors g and p and the function Psi supply every coefficient below. Psi takes the snow
        ' load s0 as its argument.
        Dim PSFSWE As PartialSafetyFactor_SWE = Pos.Loads.GetComponent(Of PartialSafetyFactor_SWE)
        Dim LoadsCase2to3 As LoadsCase2To3 = Pos.Loads.GetComponent(Of LoadsCase2To3)
        Dim SnLoad As SnowLoad = Pos.Loads.GetComponent(Of SnowLoad)

        Dim CombiB As SellaVia.Calculation.LoadCombination
        ' Shared instance. Each combination built below is appended to its CombinationRules, and
        ' nothing is cleared first.
        Dim ListBear As FemBearingList = FemBearingList.GetInstance
        Dim Combination As FentaVan.Calculation.ILoadCombination

        ' A non-zero moment means one more ordinary live case exists. The snow pair then sits at 5
        ' and 6 or at 6 and 7 instead of at 4 and 5 or at 5 and 6.
        If System.Math.Abs(LoadsCase2to3.mR(LineMoment.kNm_m)) > NullTolerance Then
            ' Cases 2 to 4 are ordinary live loads and cases 5 and 6 are the snow pair.
            If FEM.maxLF = 6 Then
                'Case 1
                Combination = New FentaVan.Calculation.LoadCombination
                ' Full g, ordinary live at 0.7 p, snow at Psi * p. For example, p = 1.5 with Psi =
                ' 0.7 gives a snow factor of 1.05.
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(1, ELoadCaseType.Dead, PSFSWE.g))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, PSFSWE.p * (0.7)))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, PSFSWE.p * (0.7)))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, PSFSWE.p * (0.7)))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, PSFSWE.p * (PSFSWE.Psi(SnLoad.s0(Distributedload.kN_m2)))))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(6, ELoadCaseType.Live, PSFSWE.p * (PSFSWE.Psi(SnLoad.s0(Distributedload.kN_m2)))))
                ' The text must mirror the term list above. Placeholders are {0} g, {1} p, {2} 0.7
                ' and {3} Psi, and "?" separates the terms L1 to L6. A factor changed in one place
                ' must change in the other.
                CombiB = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{2}*L4?{1}*{3}*L5?{1}*{3}*L6", PSFSWE.g.ToString(nf), PSFSWE.p.ToString(nf), (0.7).ToString(nf), PSFSWE.Psi(SnLoad.s0(Distributedload.kN_m2)).ToString(nf)), Combination)
                ListBear.CombinationRules.Add(CombiB)

                'Case 2
                Combination = New FentaVan.Calculation.LoadCombination
                ' Dead load reduced to 0.89 g. Ordinary live cases take full p, and snow keeps its
                ' Psi reduction.
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(1, ELoadCaseType.Dead, 0.89 * PSFSWE.g))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, PSFSWE.p))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, PSFSWE.p))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, PSFSWE.p))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, PSFSWE.p * (PSFSWE.Psi(SnLoad.s0(Distributedload.kN_m2)))))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(6, ELoadCaseType.Live, PSFSWE.p * (PSFSWE.Psi(SnLoad.s0(Distributedload.kN_m2)))))
                ' Here {2} holds 0.89 and is written before {0}, so the first term reads
                ' 0.89*g*L1.
                CombiB = New LoadCombinationObjectTree(String.Format("{2}*{0}*L1?{1}*L2?{1}*L3?{1}*L4?{1}*{3}*L5?{1}*{3}*L6", PSFSWE.g.ToString(nf), PSFSWE.p.ToString(nf), (0.89).ToString(nf), PSFSWE.Psi(SnLoad.s0(Distributedload.kN_m2)).ToString(nf)), Combination)
                ListBear.CombinationRules.Add(CombiB)

                'Case 3
                Combination = New FentaVan.Calculation.LoadCombination
                ' Snow leads at full p, while ordinary live drops to 0.7 p and dead stays at 0.89
                ' g.
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(1, ELoadCaseType.Dead, 0.89 * PSFSWE.g))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, PSFSWE.p * (0.7)))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, PSFSWE.p * (0.7)))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, PSFSWE.p * (0.7)))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, PSFSWE.p))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(6, ELoadCaseType.Live, PSFSWE.p))
                ' Placeholder roles swap compared with the previous text: {2} is 0.7 and {3} is
                ' 0.89.
                CombiB = New LoadCombinationObjectTree(String.Format("{3}*{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{2}*L4?{1}*L5?{1}*L6", PSFSWE.g.ToString(nf), PSFSWE.p.ToString(nf), (0.7).ToString(nf), (0.89).ToString(nf)), Combination)
                ListBear.CombinationRules.Add(CombiB)

            ElseIf FEM.maxLF = 7 Then '.8m
                'Case 1
                Combination = New FentaVan.Calculation.LoadCombination
                ' Seven cases: ordinary live is 2 to 5 and the snow pair is 6 and 7. The three
                ' patterns repeat with one extra 0.7-factored or full-p term.
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(1, ELoadCaseType.Dead, PSFSWE.g))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, PSFSWE.p * (0.7)))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, PSFSWE.p * (0.7)))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, PSFSWE.p * (0.7)))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, PSFSWE.p * (0.7)))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(6, ELoadCaseType.Live, PSFSWE.p * (PSFSWE.Psi(SnLoad.s0(Distributedload.kN_m2)))))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(7, ELoadCaseType.Live, PSFSWE.p * (PSFSWE.Psi(SnLoad.s0(Distributedload.kN_m2)))))
                ' Same placeholders as the six-case version, with L5 added as an ordinary 0.7 term
                ' before the two Psi terms.
                CombiB = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{2}*L4?{1}*{2}*L5?{1}*{3}*L6?{1}*{3}*L7", PSFSWE.g.ToString(nf), PSFSWE.p.ToString(nf), (0.7).ToString(nf), PSFSWE.Psi(SnLoad.s0(Distributedload.kN_m2)).ToString(nf)), Combination)
                ListBear.CombinationRules.Add(CombiB)

                'Case 2
                Combination = New FentaVan.Calculation.LoadCombination
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(1, ELoadCaseType.Dead, 0.89 * PSFSWE.g))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, PSFSWE.p))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, PSFSWE.p))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, PSFSWE.p))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, PSFSWE.p))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(6, ELoadCaseType.Live, PSFSWE.p * (PSFSWE.Psi(SnLoad.s0(Distributedload.kN_m2)))))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(7, ELoadCaseType.Live, PSFSWE.p * (PSFSWE.Psi(SnLoad.s0(Distributedload.kN_m2)))))
                ' Four full-p ordinary terms, L2 to L5, then the Psi-reduced snow pair L6 and L7.
                CombiB = New LoadCombinationObjectTree(String.Format("{2}*{0}*L1?{1}*L2?{1}*L3?{1}*L4?{1}*L5?{1}*{3}*L6?{1}*{3}*L7", PSFSWE.g.ToString(nf), PSFSWE.p.ToString(nf), (0.89).ToString(nf), PSFSWE.Psi(SnLoad.s0(Distributedload.kN_m2)).ToString(nf)), Combination)
                ListBear.CombinationRules.Add(CombiB)

                'Case 3
                Combination = New FentaVan.Calculation.LoadCombination
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(1, ELoadCaseType.Dead, 0.89 * PSFSWE.g))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, PSFSWE.p * (0.7)))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, PSFSWE.p * (0.7)))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, PSFSWE.p * (0.7)))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, PSFSWE.p * (0.7)))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(6, ELoadCaseType.Live, PSFSWE.p))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(7, ELoadCaseType.Live, PSFSWE.p))
                ' L2 to L5 at 0.7 p and L6 and L7 at full p. The dead factor 0.89 again comes from
                ' {3}.
                CombiB = New LoadCombinationObjectTree(String.Format("{3}*{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{2}*L4?{1}*{2}*L5?{1}*L6?{1}*L7", PSFSWE.g.ToString(nf), PSFSWE.p.ToString(nf), (0.7).ToString(nf), (0.89).ToString(nf)), Combination)
                ListBear.CombinationRules.Add(CombiB)
            End If
        Else
            ' Without a moment, five cases leave only 2 and 3 as ordinary live loads, with snow on
            ' 4 and 5.
            If FEM.maxLF = 5 Then  '.7m
                'Case 1
                Combination = New FentaVan.Calculation.LoadCombination
                ' Same Case 1 pattern as the other branches, with two ordinary live terms instead
                ' of three.
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(1, ELoadCaseType.Dead, PSFSWE.g))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, PSFSWE.p * (0.7)))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, PSFSWE.p * (0.7)))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, PSFSWE.p * (PSFSWE.Psi(SnLoad.s0(Distributedload.kN_m2)))))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, PSFSWE.p * (PSFSWE.Psi(SnLoad.s0(Distributedload.kN_m2)))))
                ' Ends at L5. The text has five "?"-separated terms, matching the five case terms
                ' above.
                CombiB = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{3}*L4?{1}*{3}*L5", PSFSWE.g.ToString(nf), PSFSWE.p.ToString(nf), (0.7).ToString(nf), PSFSWE.Psi(SnLoad.s0(Distributedload.kN_m2)).ToString(nf)), Combination)
                ListBear.CombinationRules.Add(CombiB)

                'Case 2
                Combination = New FentaVan.Calculation.LoadCombination
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(1, ELoadCaseType.Dead, 0.89 * PSFSWE.g))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, PSFSWE.p))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, PSFSWE.p))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, PSFSWE.p * (PSFSWE.Psi(SnLoad.s0(Distributedload.kN_m2)))))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, PSFSWE.p * (PSFSWE.Psi(SnLoad.s0(Distributedload.kN_m2)))))
                CombiB = New LoadCombinationObjectTree(String.Format("{2}*{0}*L1?{1}*L2?{1}*L3?{1}*{3}*L4?{1}*{3}*L5", PSFSWE.g.ToString(nf), PSFSWE.p.ToString(nf), (0.89).ToString(nf), PSFSWE.Psi(SnLoad.s0(Distributedload.kN_m2)).ToString(nf)), Combination)
                ListBear.CombinationRules.Add(CombiB)

                'Case 3
                Combination = New FentaVan.Calculation.LoadCombination
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(1, ELoadCaseType.Dead, 0.89 * PSFSWE.g))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, PSFSWE.p * (0.7)))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, PSFSWE.p * (0.7)))
                ' The snow pair 4 and 5 takes full p here, while cases 2 and 3 stay at 0.7 p.
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, PSFSWE.p))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, PSFSWE.p))
                CombiB = New LoadCombinationObjectTree(String.Format("{3}*{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*L4?{1}*L5", PSFSWE.g.ToString(nf), PSFSWE.p.ToString(nf), (0.7).ToString(nf), (0.89).ToString(nf)), Combination)
                ListBear.CombinationRules.Add(CombiB)

            ElseIf FEM.maxLF = 6 Then '.8m
                'Case 1
                Combination = New FentaVan.Calculation.LoadCombination
                ' Six cases without a moment produce the same three combinations as six cases with
                ' a moment.
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(1, ELoadCaseType.Dead, PSFSWE.g))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, PSFSWE.p * (0.7)))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, PSFSWE.p * (0.7)))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, PSFSWE.p * (0.7)))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, PSFSWE.p * (PSFSWE.Psi(SnLoad.s0(Distributedload.kN_m2)))))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(6, ELoadCaseType.Live, PSFSWE.p * (PSFSWE.Psi(SnLoad.s0(Distributedload.kN_m2)))))
                CombiB = New LoadCombinationObjectTree(String.Format("{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{2}*L4?{1}*{3}*L5?{1}*{3}*L6", PSFSWE.g.ToString(nf), PSFSWE.p.ToString(nf), (0.7).ToString(nf), PSFSWE.Psi(SnLoad.s0(Distributedload.kN_m2)).ToString(nf)), Combination)
                ListBear.CombinationRules.Add(CombiB)

                'Case 2
                Combination = New FentaVan.Calculation.LoadCombination
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(1, ELoadCaseType.Dead, 0.89 * PSFSWE.g))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, PSFSWE.p))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, PSFSWE.p))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, PSFSWE.p))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, PSFSWE.p * (PSFSWE.Psi(SnLoad.s0(Distributedload.kN_m2)))))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(6, ELoadCaseType.Live, PSFSWE.p * (PSFSWE.Psi(SnLoad.s0(Distributedload.kN_m2)))))
                CombiB = New LoadCombinationObjectTree(String.Format("{2}*{0}*L1?{1}*L2?{1}*L3?{1}*L4?{1}*{3}*L5?{1}*{3}*L6", PSFSWE.g.ToString(nf), PSFSWE.p.ToString(nf), (0.89).ToString(nf), PSFSWE.Psi(SnLoad.s0(Distributedload.kN_m2)).ToString(nf)), Combination)
                ListBear.CombinationRules.Add(CombiB)

                'Case 3
                Combination = New FentaVan.Calculation.LoadCombination
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(1, ELoadCaseType.Dead, 0.89 * PSFSWE.g))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(2, ELoadCaseType.Live, PSFSWE.p * (0.7)))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(3, ELoadCaseType.Live, PSFSWE.p * (0.7)))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(4, ELoadCaseType.Live, PSFSWE.p * (0.7)))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(5, ELoadCaseType.Live, PSFSWE.p))
                Combination.SubLoadCaseTerms.Add(Combination.CreateNewLoadCaseTerm(6, ELoadCaseType.Live, PSFSWE.p))
                ' Last combination of this branch. With the other two, each supported
                ' configuration adds exactly three rules to the bearing list.
                CombiB = New LoadCombinationObjectTree(String.Format("{3}*{0}*L1?{1}*{2}*L2?{1}*{2}*L3?{1}*{2}*L4?{1}*L5?{1}*L6", PSFSWE.g.ToString(nf), PSFSWE.p.ToString(nf), (0.7).ToString(nf), (0.89).ToString(nf)), Combination)
                ListBear.CombinationRules.Add(CombiB)
            End If
        End If

    End Sub

End Class
