' Adds a snow load case and US-factored load combinations on top of the Case5 DIN generation.
' LoadGen lets the base class create its cases first. It then puts the snow area load and each
' snow line load above NullTolerance into one new case, numbered one past the highest existing
' case. CombiGen registers three rules on the FemBearingList from GetInstance. The first is dead
' load alone; the other two mix case 1 with the middle cases and with case FEM.maxLF, and they
' swap the live and snow factors between those two groups.
Imports SellaVia.Common
Imports SellaVia.FEM
Imports SellaVia.Measurement
Imports HIT.Project


''' <summary>
''' Only LoadGen and CombiGen are overridden; everything else comes from Case5GenDIN.
''' </summary>
<FemGeneration(1, "Case5", "US HIT2")>
Public Class Case5GenUSHIT2
    Inherits Case5GenDIN

    Public Sub New(ByVal serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)

    End Sub

    Public Overrides Sub LoadGen()
        MyBase.LoadGen()

        ' Endverkehrslasten
        Dim x As SnowLoad = CType(Pos.Loads.GetComponent(Of SnowLoad)(), SnowLoad)

        'nach Belastungen durchlaufen
        FEM.SetMaxLoadCaseNumber()
        ' SetMaxLoadCaseNumber runs first so maxLF covers the cases the base LoadGen made, and
        ' snow takes the next number, e.g. 5 when cases 1 to 4 exist.
        Dim LF As Integer = FEM.maxLF + 1

        FemModeling.SetLAreaLoad(LF, x.s0(Distributedload.kN_m2), "Schneelast", "p")

        ' Line loads whose snow value is within NullTolerance of zero are skipped, so the snow
        ' case may hold only the area load.
        For ii = 0 To Loads.ExtraLineLoadList.Count - 1
            If Math.Abs(Loads.ExtraLineLoadList(ii).Snow(Lineload.kN_m)) > NullTolerance Then
                FemModeling.SetFreeLineLoad(LF,
                                            Loads.ExtraLineLoadList(ii).Direction.ToString,
                                            Loads.ExtraLineLoadList(ii).x(Linear.m),
                                            Loads.ExtraLineLoadList(ii).y(Linear.m),
                                            Loads.ExtraLineLoadList(ii).l(Linear.m),
                                            Loads.ExtraLineLoadList(ii).Snow(Lineload.kN_m), False, "zusätzliche Linienlast", "exlsnow")
            End If
        Next

    End Sub

    ''' <summary>
    ''' Each rule pairs a formula string, with factors formatted through nf, with FentaVan terms
    ''' whose case numbers and factors match that string's placeholders.
    ''' </summary>
    Public Overrides Sub CombiGen()

        ' Teilsicherheiten
        Dim SF As PartialSafetyFactor_US = CType(Pos.Loads.GetComponent(Of PartialSafetyFactor_US)(), PartialSafetyFactor_US)
        Dim Variable As LoadsCase2To3 = CType(Pos.Loads.GetComponent(Of LoadsCase2To3)(), LoadsCase2To3)

        Dim LC As SellaVia.Calculation.LoadCombination
        Dim LCStr As String
        Dim BearingList As SellaVia.FEM.FemBearingList = SellaVia.FEM.FemBearingList.GetInstance

        Dim CV As FentaVan.Calculation.ILoadCombination

        'EG auf alle LK
        CV = New FentaVan.Calculation.LoadCombination()
        CV.SubLoadCaseTerms.Add(CV.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Normal, 1.4))
        LCStr = "{0}*L1"
        LC = New SellaVia.Calculation.LoadCombinationObjectTree(
                String.Format(LCStr, 1.4.ToString(nf)),
                CV)
        BearingList.CombinationRules.Add(LC)

        '####################################################################################################

        ' g, p, s und x
        CV = New FentaVan.Calculation.LoadCombination()
        CV.SubLoadCaseTerms.Add(CV.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Normal, SF.g))

        ' Cases 2 to maxLF-1 take SF.p and case maxLF takes SF.Snow; with maxLF = 5 the string
        ' below becomes "{0}*L1+{1}*(L2?L3?L4)?{2}*L5".
        For i = 2 To FEM.maxLF - 1
            CV.SubLoadCaseTerms.Add(CV.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.Freie, SF.p))
        Next
        CV.SubLoadCaseTerms.Add(CV.CreateNewLoadCaseTerm(FEM.maxLF, FentaVan.Calculation.ELoadCaseType.Freie, SF.Snow))

        LCStr = "{0}*L1+{1}*(L2"
        For i = 3 To FEM.maxLF - 1
            LCStr = LCStr & "?L" & i.ToString
        Next
        LCStr = LCStr & ")" & "?{2}*L" & FEM.maxLF.ToString

        LC = New SellaVia.Calculation.LoadCombinationObjectTree(
                                String.Format(LCStr, SF.g.ToString(nf), SF.p.ToString(nf), SF.Snow.ToString(nf)),
                                CV)
        BearingList.CombinationRules.Add(LC)

        '####################################################################################################
        'g, s und x
        CV = New FentaVan.Calculation.LoadCombination()
        ' The factors are swapped here: case maxLF now takes SF.p and cases 2 to maxLF-1 take
        ' SF.Snow.
        CV.SubLoadCaseTerms.Add(CV.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Normal, SF.g))
        CV.SubLoadCaseTerms.Add(CV.CreateNewLoadCaseTerm(FEM.maxLF, FentaVan.Calculation.ELoadCaseType.Freie, SF.p))

        For i = 2 To FEM.maxLF - 1
            CV.SubLoadCaseTerms.Add(CV.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.Freie, SF.Snow))
        Next

        ' The placeholders stay in g, p, Snow order, so with maxLF = 5 this gives
        ' "{0}*L1?{1}*L5+{2}*(L2?L3?L4)".
        LCStr = "{0}*L1?{1}*L" + FEM.maxLF.ToString + "+{2}*(L2"
        For i = 3 To FEM.maxLF - 1
            LCStr = LCStr & "?L" & i.ToString
        Next
        LCStr = LCStr & ")"
        LC = New SellaVia.Calculation.LoadCombinationObjectTree(
                                String.Format(LCStr, SF.g.ToString(nf), SF.p.ToString(nf), SF.Snow.ToString(nf)),
                                CV)
        BearingList.CombinationRules.Add(LC)


    End Sub

End Class
