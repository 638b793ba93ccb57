' Extends the Case4GenDIN generator with six travelling line-load cases and a fixed set of load
' combination rules. LoadGen runs the base generation first. It then places three line loads
' running in X and three running in Y, each at the start, middle and end of a span taken from node
' coordinates. CombiGen appends eleven rules and two index groups to the FemBearingList instance.
' It treats case 1 as permanent, cases 2 to maxLF-6 as ordinary variable cases and the last six
' cases as a separate Variable_N_FFT set, matching the six cases LoadGen adds, so maxLF must count
' them when CombiGen runs.
Imports SellaVia.Measurement

<FemGenerationAttribute(1, "Case4", "NL HIT2")>
Public Class Case4GenNLHIT2
    Inherits Case4GenDIN
    Public Sub New(ByVal serviceContainer As System.IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    Public Overrides Sub LoadGen()

        ' Base cases are generated first so that SetMaxLoadCaseNumber below sees them and the new
        ' cases are numbered after them.
        MyBase.LoadGen()

        Dim TLD As Project.LoadTrain = Pos.Loads.GetComponent(Of Project.LoadTrain)()

        ' temp is one above the highest existing case, so the six new cases take numbers temp to
        ' temp+5 without overwriting any existing case.
        FEM.SetMaxLoadCaseNumber()
        Dim temp As Integer = FEM.maxLF + 1

        Dim Geom As Project.Case2SlabGeometrie = Pos.Geometry.GetComponent(Of Project.Case2SlabGeometrie)()


        ' Node nKy*(nKx-1)+1 serves as the node opposite node 1 along X; for example nKx=5 and
        ' nKy=4 give node 17, and Length_X is node 17's X minus node 1's X.
        Dim Length_X As Double = FEM.Knoten(FEM.nKy * (FEM.nKx - 1) + 1).X - FEM.Knoten(1).X
        ' Length_Y runs from that same node to the last node nK, for example from node 17 to node
        ' 20.
        Dim Length_Y As Double = FEM.Knoten(FEM.nK).Y - FEM.Knoten(FEM.nKy * (FEM.nKx - 1) + 1).Y

        ' Three X runs of length l and intensity q start at Knoten(1).X, at the centred position
        ' (Length_X - l)/2 and at the end position Length_X - l. With Length_X=10 and l=4, the
        ' last two start at 3 and 6. TLD.a stays fixed in the following argument.
        FemModeling.SetFreeLineLoad(temp, "X", FEM.Knoten(1).X, TLD.a(Linear.m), TLD.l(Linear.m), TLD.q(Lineload.kN_m), False, "Lastzug", "LT")
        FemModeling.SetFreeLineLoad(temp + 1, "X", (Length_X - TLD.l(Linear.m)) / 2, TLD.a(Linear.m), TLD.l(Linear.m), TLD.q(Lineload.kN_m), False, "Lastzug", "LT")
        FemModeling.SetFreeLineLoad(temp + 2, "X", Length_X - TLD.l(Linear.m), TLD.a(Linear.m), TLD.l(Linear.m), TLD.q(Lineload.kN_m), False, "Lastzug", "LT")


        ' The three Y runs mirror the X set: Length_X - TLD.a stays fixed, and the Y start takes
        ' the corner node's Y, then (Length_Y - l)/2, then Length_Y - l.
        FemModeling.SetFreeLineLoad(temp + 3, "Y", Length_X - TLD.a(Linear.m), FEM.Knoten(FEM.nKy * (FEM.nKx - 1) + 1).Y, TLD.l(Linear.m), TLD.q(Lineload.kN_m), False, "Lastzug", "LT")
        FemModeling.SetFreeLineLoad(temp + 4, "Y", Length_X - TLD.a(Linear.m), (Length_Y - TLD.l(Linear.m)) / 2, TLD.l(Linear.m), TLD.q(Lineload.kN_m), False, "Lastzug", "LT")
        FemModeling.SetFreeLineLoad(temp + 5, "Y", Length_X - TLD.a(Linear.m), Length_Y - TLD.l(Linear.m), TLD.l(Linear.m), TLD.q(Lineload.kN_m), False, "Lastzug", "LT")


    End Sub

    Public Overrides Sub CombiGen()
        Dim psf As Project.PartialSafetyFactor_NLHIT2 = Pos.Loads.GetComponent(Of Project.PartialSafetyFactor_NLHIT2)()

        Dim Comb2 As SellaVia.Calculation.LoadCombination

        ' Every rule and group built below is appended to this instance's lists, so each call adds
        ' them again.
        Dim f As SellaVia.FEM.FemBearingList = SellaVia.FEM.FemBearingList.GetInstance()


        Dim str As String = String.Empty
        ' With maxLF = 9 a fixed label naming L1 to L3 is used. Otherwise the label opens with L2
        ' and L3 and lists further cases up to L(maxLF-6) with the same separator, closing the
        ' bracket at the end.
        If (FEM.maxLF = 9) Then
            str = "{0}*L1?{1}*L2?{1}*L3"
        Else
            str = "{0}*L1+{1}*(L2?L3"
            ' Starts at 4 because L2 and L3 are already in the literal; for maxLF below 10 nothing
            ' is added. For example, maxLF=12 appends L4, L5 and L6.
            For i As Integer = 4 To FEM.maxLF - 6
                str = str & "?L" & i.ToString
            Next
            str = str & ")"
        End If

        Dim Comb As FentaVan.Calculation.ILoadCombination
        Dim str2 As String

        ' Each rule pairs a numeric combination with a label formatted from the same factors using
        ' nf. Case 1 is permanent and the other cases are variable.
        Comb = New FentaVan.Calculation.LoadCombination
        Comb.SubLoadCaseTerms.Add(Comb.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, psf.g))
        ' For maxLF below 8 this loop is empty and only the permanent term remains.
        For i As Integer = 2 To FEM.maxLF - 6
            Comb.SubLoadCaseTerms.Add(Comb.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.Variable, psf.p))
        Next
        Comb2 = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format(str, psf.g.ToString(nf), psf.p.ToString(nf)), Comb)
        f.CombinationRules.Add(Comb2)


        Comb = New FentaVan.Calculation.LoadCombination
        ' gg goes on case 1 and p*Psi on each variable case. The label shows the product as the
        ' text p*Psi rather than its computed value.
        Comb.SubLoadCaseTerms.Add(Comb.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, psf.gg))
        For i As Integer = 2 To FEM.maxLF - 6
            Comb.SubLoadCaseTerms.Add(Comb.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.Variable, psf.p * psf.Psi))
        Next
        Comb2 = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format(str, psf.gg.ToString(nf), String.Format("{0}*{1}", psf.p.ToString(nf), psf.Psi.ToString(nf))), Comb)
        f.CombinationRules.Add(Comb2)

        Comb = New FentaVan.Calculation.LoadCombination
        ' 0.9 is used on the permanent case both in the term and in the label.
        Comb.SubLoadCaseTerms.Add(Comb.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, 0.9))
        For i As Integer = 2 To FEM.maxLF - 6
            Comb.SubLoadCaseTerms.Add(Comb.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.Variable, psf.p))
        Next
        Comb2 = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format(str, 0.9.ToString(nf), psf.p.ToString(nf)), Comb)
        f.CombinationRules.Add(Comb2)

        'Kombination NLZ_gV
        Comb = New FentaVan.Calculation.LoadCombination
        Comb.SubLoadCaseTerms.Add(Comb.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, psf.g))
        ' Only the last six case numbers, maxLF-5 to maxLF, are included, typed Variable_N_FFT
        ' rather than Variable.
        For i As Integer = FEM.maxLF - 5 To FEM.maxLF
            Comb.SubLoadCaseTerms.Add(Comb.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.Variable_N_FFT, psf.p))
        Next
        ' The label lists those six cases separated by "|". For example, maxLF=15 gives
        ' g*L1+p*(L10|L11|L12|L13|L14|L15).
        str2 = "{0}*L1+{1}*(L{2}"
        str2 = String.Format(str2, psf.g.ToString(nf), psf.p.ToString(nf), FEM.maxLF - 5)
        ' Always five iterations, so together with L{2} the label names exactly six cases.
        For i As Integer = FEM.maxLF - 4 To FEM.maxLF
            str2 = str2 & String.Format("|L{0}", i)
        Next
        str2 = str2 & ")"
        Comb2 = New SellaVia.Calculation.LoadCombinationObjectTree(str2, Comb)
        f.CombinationRules.Add(Comb2)

        'Kombination NLS_gV
        Comb = New FentaVan.Calculation.LoadCombination
        ' Same six cases with gg on case 1 and p*Psi on each, mirroring the second ordinary rule.
        Comb.SubLoadCaseTerms.Add(Comb.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, psf.gg))
        For i As Integer = FEM.maxLF - 5 To FEM.maxLF
            Comb.SubLoadCaseTerms.Add(Comb.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.Variable_N_FFT, psf.p * psf.Psi))
        Next
        str2 = "{0}*L1+{1}*(L{2}"
        str2 = String.Format(str2, psf.gg.ToString(nf), String.Format("{0}*{1}", psf.p.ToString(nf), psf.Psi.ToString(nf)), FEM.maxLF - 5)
        For i As Integer = FEM.maxLF - 4 To FEM.maxLF
            str2 = str2 & String.Format("|L{0}", i)
        Next
        str2 = str2 & ")"
        Comb2 = New SellaVia.Calculation.LoadCombinationObjectTree(str2, Comb)
        f.CombinationRules.Add(Comb2)

        'Kombination NL08_gV
        Comb = New FentaVan.Calculation.LoadCombination
        ' Same six cases with 0.9 on case 1, mirroring the third ordinary rule.
        Comb.SubLoadCaseTerms.Add(Comb.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, 0.9))
        For i As Integer = FEM.maxLF - 5 To FEM.maxLF
            Comb.SubLoadCaseTerms.Add(Comb.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.Variable_N_FFT, psf.p))
        Next
        str2 = "{0}*L1+{1}*(L{2}"
        str2 = String.Format(str2, 0.9.ToString(nf), psf.p.ToString(nf), FEM.maxLF - 5)
        For i As Integer = FEM.maxLF - 4 To FEM.maxLF
            str2 = str2 & String.Format("|L{0}", i)
        Next
        str2 = str2 & ")"
        Comb2 = New SellaVia.Calculation.LoadCombinationObjectTree(str2, Comb)
        f.CombinationRules.Add(Comb2)

        'Kombination NLZ_Z
        Comb = New FentaVan.Calculation.LoadCombination
        ' From here on, case 1 has factor 1 throughout. This rule applies mf to the ordinary
        ' cases, and its label shows 1*mf.
        Comb.SubLoadCaseTerms.Add(Comb.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, 1))
        For i As Integer = 2 To FEM.maxLF - 6
            Comb.SubLoadCaseTerms.Add(Comb.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.Variable, psf.mf))
        Next
        Comb2 = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format(str, 1.0.ToString(nf), String.Format("{0}*{1}", 1.0.ToString(nf), psf.mf.ToString(nf))), Comb)
        f.CombinationRules.Add(Comb2)

        'Kombination NLZ_V
        Comb = New FentaVan.Calculation.LoadCombination
        ' Factor 1 on every ordinary variable case.
        Comb.SubLoadCaseTerms.Add(Comb.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, 1))
        For i As Integer = 2 To FEM.maxLF - 6
            Comb.SubLoadCaseTerms.Add(Comb.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.Variable, 1))
        Next
        Comb2 = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format(str, 1.0.ToString(nf), 1.0.ToString(nf)), Comb)
        f.CombinationRules.Add(Comb2)

        'Kombination NLS_V
        Comb = New FentaVan.Calculation.LoadCombination
        ' Psi alone on the ordinary variable cases, shown as 1*Psi in the label.
        Comb.SubLoadCaseTerms.Add(Comb.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, 1))
        For i As Integer = 2 To FEM.maxLF - 6
            Comb.SubLoadCaseTerms.Add(Comb.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.Variable, 1 * psf.Psi))
        Next
        Comb2 = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format(str, 1.0.ToString(nf), String.Format("{0}*{1}", 1.0.ToString(nf), psf.Psi.ToString(nf))), Comb)
        f.CombinationRules.Add(Comb2)

        'Kombination NLZ_Z
        Comb = New FentaVan.Calculation.LoadCombination
        ' Factor 1 on the last six cases, labelled with the "|"-separated list.
        Comb.SubLoadCaseTerms.Add(Comb.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, 1))
        For i As Integer = FEM.maxLF - 5 To FEM.maxLF
            Comb.SubLoadCaseTerms.Add(Comb.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.Variable_N_FFT, 1))
        Next
        str2 = "{0}*L1+{1}*(L{2}"
        str2 = String.Format(str2, 1.0.ToString(nf), 1.0.ToString(nf), FEM.maxLF - 5)
        For i As Integer = FEM.maxLF - 4 To FEM.maxLF
            str2 = str2 & String.Format("|L{0}", i)
        Next
        str2 = str2 & ")"
        Comb2 = New SellaVia.Calculation.LoadCombinationObjectTree(str2, Comb)
        f.CombinationRules.Add(Comb2)

        'Kombination NLS_Z
        Comb = New FentaVan.Calculation.LoadCombination
        ' Psi on the last six cases, labelled 1*Psi.
        Comb.SubLoadCaseTerms.Add(Comb.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, 1))
        For i As Integer = FEM.maxLF - 5 To FEM.maxLF
            Comb.SubLoadCaseTerms.Add(Comb.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.Variable_N_FFT, 1 * psf.Psi))
        Next
        str2 = "{0}*L1+{1}*(L{2}"
        str2 = String.Format(str2, 1.0.ToString(nf), String.Format("{0}*{1}", 1.0.ToString(nf), psf.Psi.ToString(nf)), FEM.maxLF - 5)
        For i As Integer = FEM.maxLF - 4 To FEM.maxLF
            str2 = str2 & String.Format("|L{0}", i)
        Next
        str2 = str2 & ")"
        Comb2 = New SellaVia.Calculation.LoadCombinationObjectTree(str2, Comb)
        f.CombinationRules.Add(Comb2)


        ' Eleven rules are appended above. If f.CombinationRules held none before, indices 0 to 6
        ' are the six factored rules plus the mf rule. Indices 7 to 10 are the four rules with
        ' permanent factor 1 and variable factor 1 or Psi.
        Dim Group1 As List(Of Integer) = New List(Of Integer)
        Dim Group2 As List(Of Integer) = New List(Of Integer)

        For i As Integer = 0 To 6
            Group1.Add(i)
        Next

        For i As Integer = 7 To 10
            Group2.Add(i)
        Next

        f.CombinationGroups.Add(Group1)
        f.CombinationGroups.Add(Group2)

    End Sub

End Class
