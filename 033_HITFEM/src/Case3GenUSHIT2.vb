' Extends the DIN case 3 generator with extra snow loading and US load combinations. LoadGen first
' runs the base load generation. It then appends two snow load cases that split the slab area at a
' y value, and adds the extra snow line loads to the first of the two. CombiGen adds three rules
' to the shared FemBearingList: L1 factored by 1.4, then two combinations that swap the live and
' snow factors between cases 2 to maxLF-2 and the two highest cases.
Option Explicit On
Imports SellaVia.FEM
Imports SellaVia.Measurement
Imports FentaVan.Calculation
Imports HIT.Contract
Imports HIT.Project

''' <summary>
''' Wird genutzt zum Generieren des FE-Models dür Fall 3
''' </summary>
''' <remarks></remarks>
<FemGeneration(1, "Case3", "US HIT2")>
Public Class Case3GenUSHIT2
    Inherits Case3GenDIN

#Region "Constructors"
    ''' <summary>
    ''' Ergänzt die Klasse <see cref="Case3GenDIN"/> um die Erstellung der Last- und Lagerkombinationen
    ''' </summary>
    Public Sub New(serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub
#End Region

#Region "Methods"
    Public Overrides Sub LoadGen()
        MyBase.LoadGen()
        Dim Loads As LoadsCase2To3 = Me.Pos.Loads.GetComponent(Of LoadsCase2To3)()
        Dim snowLoad As SnowLoad = Me.Pos.Loads.GetComponent(Of SnowLoad)()
        Dim LoadCaseStart As Integer
        ' The maximum must be refreshed before maxLF is read, or the snow cases could reuse
        ' numbers the base class already assigned.
        Me.FEM.SetMaxLoadCaseNumber()
        LoadCaseStart = Me.FEM.maxLF + 1
        ' With nodes numbered column by column, nKy per column, node nK - nKy + 1 starts the last
        ' column, so bx is the grid's x extent; node nKy ends the first column, giving the y
        ' extent ly.
        Dim bx As Double = Me.FEM.Knoten(Me.FEM.nK - Me.FEM.nKy + 1).X - Me.FEM.Knoten(1).X
        Dim ly As Double = Me.FEM.Knoten(Me.FEM.nKy).Y - Me.FEM.Knoten(1).Y
        Dim Nachbar_ly As Double = 0.0
        Dim x0 As Double = Me.FEM.Knoten(1).X
        ' Nachbar_ly stays 0.0 when FEFirstNodeBearingLeft is not positive, which sends the split
        ' to the middle node below.
        If FEFirstNodeBearingLeft > 0 Then
            Nachbar_ly = Me.FEM.Knoten(FEFirstNodeBearingLeft).Y - Me.FEM.Knoten(1).Y
        End If
        ' Example with split 1.2 and ly 4.0: the first snow case loads y 0.0 to 1.2 and the second
        ' 1.2 to 4.0, both across x0 to x0 + bx with the full s0; splits up to 0.1 fall back to
        ' the midpoint.
        If Nachbar_ly > 0.1 Then
            FemModeling.SetPartAreaLoad(LoadCaseStart, snowLoad.s0(Distributedload.kN_m2), x0, 0.0, x0 + bx, Nachbar_ly, "Schneelast", "p")
            FemModeling.SetPartAreaLoad(LoadCaseStart + 1, snowLoad.s0(Distributedload.kN_m2), x0, Nachbar_ly, x0 + bx, ly, "Schneelast", "p")
        Else
            ' Halves round away from zero: nKy = 5 gives node 3, nKy = 7 gives node
            ' 4. The node's own Y is used as the split.
            Dim Nachbar_Ly_d2 As Double = Me.FEM.Knoten(Convert.ToInt32(Math.Round(Me.FEM.nKy / 2, MidpointRounding.AwayFromZero))).Y
            FemModeling.SetPartAreaLoad(LoadCaseStart, snowLoad.s0(Distributedload.kN_m2), x0, 0.0, x0 + bx, Nachbar_Ly_d2, "Schneelast", "p")
            FemModeling.SetPartAreaLoad(LoadCaseStart + 1, snowLoad.s0(Distributedload.kN_m2), x0, Nachbar_Ly_d2, x0 + bx, ly, "Schneelast", "p")
        End If

        ' Only the first snow case receives extra line loads, and entries whose snow value lies
        ' within NullTolerance of zero are skipped.
        For i As Integer = 0 To CType(Loads, LoadsCase4To6).ExtraLineLoadList.Count - 1
            If Math.Abs(CType(Loads, LoadsCase4To6).ExtraLineLoadList(i).Snow(Lineload.kN_m)) > NullTolerance Then
                FemModeling.SetFreeLineLoad(LoadCaseStart, CType(Loads, LoadsCase4To6).ExtraLineLoadList(i).Direction.ToString(), CType(Loads, LoadsCase4To6).ExtraLineLoadList(i).x(Linear.m), CType(Loads, LoadsCase4To6).ExtraLineLoadList(i).y(Linear.m), CType(Loads, LoadsCase4To6).ExtraLineLoadList(i).l(Linear.m), CType(Loads, LoadsCase4To6).ExtraLineLoadList(i).Snow(Lineload.kN_m), False, "zusätzliche Linienlast", "exlsnow")
            End If
        Next
    End Sub

    Public Overrides Sub CombiGen()
        Dim PSF_Us As PartialSafetyFactor_US = Me.Pos.Loads.GetComponent(Of PartialSafetyFactor_US)()
        Dim Loads As LoadsCase2To3 = Me.Pos.Loads.GetComponent(Of LoadsCase2To3)()
        Dim LK As SellaVia.Calculation.LoadCombination

        Dim FemBearings_List As FemBearingList = FemBearingList.GetInstance()
        Dim loadC As ILoadCombination

        'Gesamtsystem: LK_ULS_0:= 1,40*L1
        loadC = New LoadCombination
        ' The first rule is the permanent case alone, factored by 1.4.
        loadC.SubLoadCaseTerms.Add(loadC.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.4))
        LK = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{0}*L1", 1.4.ToString(nf)), loadC)
        FemBearings_List.CombinationRules.Add(LK)

        'Verlegebelastung: LK_ULS_1 := g*L1 + p*(L2 ? ... ) + Snow*(L(n-1) ? Ln)
        loadC = New LoadCombination
        loadC.SubLoadCaseTerms.Add(loadC.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, PSF_Us.g))
        ' Cases 2 to maxLF-2 take the live factor p; when maxLF is 3 or less, this loop adds
        ' nothing.
        For n As Integer = 2 To Me.FEM.maxLF - 2
            loadC.SubLoadCaseTerms.Add(loadC.CreateNewLoadCaseTerm(n, ELoadCaseType.Live, PSF_Us.p))
        Next
        loadC.SubLoadCaseTerms.Add(loadC.CreateNewLoadCaseTerm(Me.FEM.maxLF - 1, ELoadCaseType.Live, PSF_Us.Snow))
        loadC.SubLoadCaseTerms.Add(loadC.CreateNewLoadCaseTerm(Me.FEM.maxLF, ELoadCaseType.Live, PSF_Us.Snow))

        Dim LF_String As String = String.Empty
        ' The label must name the same cases as the terms; with maxLF = 6 it becomes
        ' {0}*L1+{1}*(L2?L3?L4)+{2}*(L5?L6), filled with g, p and Snow.
        LF_String = "{0}*L1+{1}*(L2"
        For n As Integer = 3 To Me.FEM.maxLF - 2
            LF_String += "?L" & n.ToString
        Next
        LF_String &= ")"
        LF_String &= "+{2}*(L" & (Me.FEM.maxLF - 1).ToString & "?L" & (Me.FEM.maxLF).ToString & ")"
        LK = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format(LF_String, PSF_Us.g.ToString(nf), PSF_Us.p.ToString(nf), PSF_Us.Snow.ToString(nf)), loadC)

        FemBearings_List.CombinationRules.Add(LK)

        'LK_ULS_1_1 := g*L1 + p*(L(n-1) ? Ln) + Snow*(L2 ? ...)
        loadC = New LoadCombination
        ' The same cases as the previous rule, with the factors swapped: p goes to the two highest
        ' cases and Snow to cases 2 to maxLF-2.
        loadC.SubLoadCaseTerms.Add(loadC.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, PSF_Us.g))
        loadC.SubLoadCaseTerms.Add(loadC.CreateNewLoadCaseTerm(Me.FEM.maxLF - 1, ELoadCaseType.Live, PSF_Us.p))
        loadC.SubLoadCaseTerms.Add(loadC.CreateNewLoadCaseTerm(Me.FEM.maxLF - 0, ELoadCaseType.Live, PSF_Us.p))
        For n As Integer = 2 To Me.FEM.maxLF - 2
            loadC.SubLoadCaseTerms.Add(loadC.CreateNewLoadCaseTerm(n, ELoadCaseType.Live, PSF_Us.Snow))
        Next

        ' With maxLF = 6 this gives {0}*L1+{1}*(L5?L6)+{2}*(L2?L3?L4).
        LF_String = "{0}*L1+{1}*(L" & CType(Me.FEM.maxLF - 1, Integer).ToString & "?L" & Me.FEM.maxLF.ToString & ")+{2}*(L2"
        For n As Integer = 3 To Me.FEM.maxLF - 2
            LF_String &= "?L" & n.ToString
        Next
        LF_String &= ")"
        LK = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format(LF_String, PSF_Us.g.ToString(nf), PSF_Us.p.ToString(nf), PSF_Us.Snow.ToString(nf)), loadC)

        FemBearings_List.CombinationRules.Add(LK)

    End Sub
#End Region
End Class
