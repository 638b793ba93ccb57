' Builds the FEM load cases and the load combination rules for Case3 slabs, in three variants
' picked by the norm lists in the FemGeneration attribute. Each class overrides LoadGen, which
' first runs the base Case3Gen generation and then places area, line and free line loads onto
' numbered load cases. It also overrides CombiGen, which turns those case numbers into factored
' combinations added to the shared FemBearingList instance. Case3GenGP reuses the DIN loads and
' changes only the combination factors, while Case3GenPL gives each load kind its own case. Rules
' refer to cases by number, so the numbering in LoadGen and CombiGen must stay in step, and in
' Case3GenPL LoadGen must run before CombiGen because it sets the flag CombiGen reads.
Imports SellaVia.FEM.FemModeling
Imports SellaVia.Measurement
Imports HIT.Project
Imports HIT.Contract
Imports System.Drawing.Drawing2D
Imports FentaVan.Extensions
Imports SellaVia.FEM

''' <summary>
''' Puts slab weight, cover and balustrade into load case 1 and splits the traffic load across cases
''' 2 and 3. Case 4 holds the edge moment when one is given, and the next case holds extra live line
''' loads.
''' </summary>
<FemGeneration(1, "Case3", "DIN, ÖNorm97")> _
 Public Class Case3GenDIN
     Inherits Case3Gen

    Public Sub New(serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    ''' <summary>
    ''' Calls the base generation first and then adds loads. The code reads the nodes as columns of
    ''' nKy nodes, so node 1 and node nK - nKy + 1 are the first nodes of the first and last
    ''' columns.
    ''' </summary>
    Public Overrides Sub LoadGen()
        MyBase.LoadGen()

        ' All three permanent kinds share case 1, so CombiGen can only scale them with one common
        ' factor.
        SetAreaLoad(1, Loads.gSlab(Distributedload.kN_m2), "Platteneigengewicht", "gSlab")
        SetAreaLoad(1, Loads.gCover(Distributedload.kN_m2), "Belagsgewicht", "gCover")
        SetLineLoad(1, Loads.gBal(Lineload.kN_m), 0, 0, eLineLoadSide.Globale_Z_Richtung_g, False, 0, 0, 0, "Geländer", "gGel")
        'zuätzliche Geländerstreifenlast
        If Loads.gBalSurrounding Then
            ' With gBalSurrounding the balustrade load also runs along two edges: from node 1 to
            ' the left bearing node, and from the first node of the last column to the right
            ' bearing node. An edge is skipped when its bearing node is 0 or equals the start
            ' node, which would give a strip of no length.
            Dim n As Integer = 1

            If (FEFirstNodeBearingLeft > 0) AndAlso (FEFirstNodeBearingLeft <> n) Then
                SetLineLoad(1, Loads.gBal(Lineload.kN_m), 0, 0, eLineLoadSide.Totale_Verteilungslänge_g, False, n, FEFirstNodeBearingLeft, 1, "Geländer", "gGel")
            End If
            n = FEM.nK - FEM.nKy + 1
            If (FEFirstNodeBearingRight > 0) AndAlso (FEFirstNodeBearingRight <> n) Then
                SetLineLoad(1, Loads.gBal(Lineload.kN_m), 0, 0, eLineLoadSide.Totale_Verteilungslänge_g, False, n, FEFirstNodeBearingRight, 1, "Geländer", "gGel")
            End If
        End If

        ' Extra live line loads take the case after the traffic and moment cases: 5 when an edge
        ' moment occupies case 4, otherwise 4, so the case numbers have no gap. Example: mR = 0
        ' gives lLM = 4, and mR = 2 kNm/m gives lLM = 5.
        Dim lLM As Integer = CInt(IIf(Math.Abs(Loads.mR(LineMoment.kNm_m)) > FemGeneration.NullTolerance, 5, 4))
        ' Each extra line load can give two loads: its permanent part g goes into case 1 and its
        ' live part p into case lLM. A part whose magnitude is within NullTolerance is not placed.
        For i As Integer = 0 To Loads.ExtraLineLoadList.Count - 1
            If (Math.Abs(Loads.ExtraLineLoadList(i).g(Lineload.kN_m)) > FemGeneration.NullTolerance) Then
                SetFreeLineLoad(1, Loads.ExtraLineLoadList(i).Direction.ToString, Loads.ExtraLineLoadList(i).x(Linear.m), Loads.ExtraLineLoadList(i).y(Linear.m), Loads.ExtraLineLoadList(i).l(Linear.m), Loads.ExtraLineLoadList(i).g(Lineload.kN_m), False, "zusätzliche Linienlast", "exlq")
            End If
            If (Math.Abs(Loads.ExtraLineLoadList(i).p(Lineload.kN_m)) > FemGeneration.NullTolerance) Then
                SetFreeLineLoad(lLM, Loads.ExtraLineLoadList(i).Direction.ToString, Loads.ExtraLineLoadList(i).x(Linear.m), Loads.ExtraLineLoadList(i).y(Linear.m), Loads.ExtraLineLoadList(i).l(Linear.m), Loads.ExtraLineLoadList(i).p(Lineload.kN_m), False, "zusätzliche Linienlast", "exlp")
            End If
        Next

#Region "Verkehreslast"
        ' sX is the X distance from the first to the last column and sYLeft is the height of the
        ' first column. sYRight measures the first column up to the left bearing node and stays 0
        ' when there is no such node.
        Dim sX As Double = FEM.Knoten(FEM.nK - FEM.nKy + 1).X - FEM.Knoten(1).X
        Dim sYLeft As Double = FEM.Knoten(FEM.nKy).Y - FEM.Knoten(1).Y
        Dim sYRight As Double = 0
        Dim xPart As Double = FEM.Knoten(1).X
        If FEFirstNodeBearingLeft > 0 Then
            sYRight = FEM.Knoten(FEFirstNodeBearingLeft).Y - FEM.Knoten(1).Y
        End If
        ' Traffic load is placed as two rectangles in the separate cases 2 and 3. A split height
        ' of 0.1 or less counts as no split.
        If sYRight > 0.1 Then
            ' Example: sYRight = 1.5 with sYLeft = 4.0 gives a strip from y 0 to 1.5 in case 2 and
            ' one from 1.5 to 4.0 in case 3. Both span X from xPart to xPart + sX.
            SetPartAreaLoad(2, Loads.p(Distributedload.kN_m2), xPart, 0, xPart + sX, sYRight, "Flächenverkehrslast", "p")
            SetPartAreaLoad(3, Loads.p(Distributedload.kN_m2), xPart, sYRight, xPart + sX, sYLeft, "Flächenverkehrslast", "p")
        Else
            ' If the left bearing gives no usable split, the traffic area is split at a node of
            ' the first column near its middle. Halves round away from zero: nKy = 5 gives
            ' node 3, and nKy = 7 gives node 4.
            Dim yHalf As Double = FEM.Knoten(Convert.ToInt32(Math.Round(FEM.nKy / 2, MidpointRounding.AwayFromZero))).Y
            SetPartAreaLoad(2, Loads.p(Distributedload.kN_m2), xPart, 0, xPart + sX, yHalf, "Flächenverkehrslast", "p")
            SetPartAreaLoad(3, Loads.p(Distributedload.kN_m2), xPart, yHalf, xPart + sX, sYLeft, "Flächenverkehrslast", "p")
        End If

        ' The edge moment is placed only when mR exceeds NullTolerance, the same test that made
        ' lLM 5 above.
        If Math.Abs(Loads.mR(LineMoment.kNm_m)) > FemGeneration.NullTolerance Then
            ' The global edge moment is passed in the second value slot, while the edge strips
            ' below pass it in the third.
            SetLineLoad(4, 0, Loads.mR(LineMoment.kNm_m), 0, eLineLoadSide.Globale_Z_Richtung_g, False, 0, 0, 0, "Randmoment", "mR")

            ' Along the bearing edges the moment has opposite signs, -mR on the left edge and +mR
            ' on the right. The skip rule is the same as for the balustrade strips.
            If Loads.gBalSurrounding Then
                Dim n As Integer = 1
                If (FEFirstNodeBearingLeft > 0) AndAlso (FEFirstNodeBearingLeft <> n) Then
                    SetLineLoad(4, 0, 0, -Loads.mR(LineMoment.kNm_m), eLineLoadSide.Totale_Verteilungslänge_g, False, n, FEFirstNodeBearingLeft, 1, "Randmoment", "mR")
                End If
                n = FEM.nK - FEM.nKy + 1
                If (FEFirstNodeBearingRight > 0) AndAlso (FEFirstNodeBearingRight <> n) Then
                    SetLineLoad(4, 0, 0, Loads.mR(LineMoment.kNm_m), eLineLoadSide.Totale_Verteilungslänge_g, False, n, FEFirstNodeBearingRight, 1, "Randmoment", "mR")
                End If
            End If

        End If


#End Region

    End Sub
    ''' <summary>
    ''' Adds one unfactored rule: case 1 as permanent and every case from 2 to FEM.maxLF as
    ''' rheological, each with factor 1. The label joins the case names with "?", so maxLF = 4 gives
    ''' "L1?L2?L3?L4".
    ''' </summary>
    Public Overrides Sub CombiGen()
        Dim tmpStr As String
        Dim lc As New SellaVia.Calculation.LoadCombination

        tmpStr = "L1"
        For i As Integer = 2 To FEM.maxLF
            tmpStr = tmpStr & "?L" & i.ToString
        Next
        Dim lObj As FentaVan.Calculation.ILoadCombination
        ' Ständige Last
        lObj = New FentaVan.Calculation.LoadCombination()
        ' Case 1 is the only term typed Permanent; each later case is typed Rheological.
        lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, 1))
        For i As Integer = 2 To FEM.maxLF
            lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.Rheological, 1))
        Next
        lc = New SellaVia.Calculation.LoadCombinationObjectTree(tmpStr, lObj)
        ' The rule is appended to the list held by the shared FemBearingList instance.
        FemBearingList.GetInstance.CombinationRules.Add(lc)
        
    End Sub

End Class

''' <summary>
''' Takes its loads unchanged from Case3GenDIN and replaces only the combination step with factored
''' rules.
''' </summary>
<FemGeneration(1, "Case3", "DIN 1045-1, DIN 1045-1 (2006), DIN 1045-1 HIT2, ÖNorm01, BEL, SIA 162, SIA 262, SIA 262 HIT2, BS, BEL HIT2, BS HIT2, EC2 CZ HIT2, A HIT2, ETA HIT2")> _
Public Class Case3GenGP
    Inherits Case3GenDIN

    Public Sub New(serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub


    ''' <summary>
    ''' Adds two rules that differ only in the factor on case 1. The first uses sf.g and the second
    ''' uses 1, and both apply sf.p to every case from 2 to maxLF.
    ''' </summary>
    Public Overrides Sub CombiGen()
        Dim sf As PartialSafetyFactor_gp = Pos.Loads.GetComponent(Of PartialSafetyFactor_gp)()
        Dim ls As LoadsCase2To3 = Pos.Loads.GetComponent(Of LoadsCase2To3)()
        Dim tmpStr As String
        Dim lc As New SellaVia.Calculation.LoadCombination
        Dim fs As SellaVia.FEM.FemBearingList = SellaVia.FEM.FemBearingList.GetInstance()

        ' The label keeps {0} and {1} for the factors and wraps the later cases in brackets. L2 is
        ' part of the literal, so the loop starts at 3. Example: maxLF = 4 gives
        ' "{0}*L1+{1}*(L2?L3?L4)".
        tmpStr = "{0}*L1+{1}*(L2"
        For i As Integer = 3 To FEM.maxLF
            tmpStr = tmpStr & "?L" & i.ToString
        Next
        tmpStr = tmpStr & ")"
        Dim lObj As FentaVan.Calculation.ILoadCombination
        ' Ständige Last
        lObj = New FentaVan.Calculation.LoadCombination()
        lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, sf.g))
        For i As Integer = 2 To FEM.maxLF
            lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.Rheological, sf.p))
        Next

        ' The factors are formatted with nf for the label text only; the term objects hold the
        ' numeric factors.
        lc = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format(tmpStr, sf.g.ToString(nf), sf.p.ToString(nf)), lObj)
        fs.CombinationRules.Add(lc)
        ' Freie Last
        lObj = New FentaVan.Calculation.LoadCombination()
        ' Second rule keeps the permanent case at factor 1 and builds its label from the same
        ' template.
        lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, 1))
        For i As Integer = 2 To FEM.maxLF
            lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.Rheological, sf.p))
        Next
        lc = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format(tmpStr, 1.0.ToString(nf), sf.p.ToString(nf)), lObj)
        fs.CombinationRules.Add(lc)

    End Sub

End Class

''' <summary>
''' Gives each load kind its own case: 1 slab weight, 2 cover, 3 balustrade, 4 and 5 traffic, 6 edge
''' moment, and 7 extra live line loads. Permanent parts of extra line loads share case 1.
''' </summary>
<FemGeneration(1, "Case3", "PL, CZ, CZ HIT2, CZ EC2 HIT2, PL HIT2")> _
Public Class Case3GenPL
    Inherits Case3Gen
    ''' <summary>
    ''' Set by LoadGen when any extra line load has a live part. CombiGen reads it to decide whether
    ''' case 7 joins the rules.
    ''' </summary>
    Protected HasExtraLiveLoads As Boolean = False
    Public Sub New(serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub


    Public Overrides Sub LoadGen()
        MyBase.LoadGen()
        ' Reset on each run so that a value from an earlier generation does not reach CombiGen.
        HasExtraLiveLoads = False
        ' Slab weight, cover and balustrade go to separate cases, which lets CombiGen give each
        ' its own factor.
        SetAreaLoad(1, Loads.gSlab(Distributedload.kN_m2), "Platteneigengewicht", "gSlab")
        SetAreaLoad(2, Loads.gCover(Distributedload.kN_m2), "Belagsgewicht", "gCover")
        SetLineLoad(3, Loads.gBal(Lineload.kN_m), 0, 0, eLineLoadSide.Globale_Z_Richtung_g, False, 0, 0, 0, "Geländer", "gGel")
        'zusätzliche Geländerstreifenlast
        If Loads.gBalSurrounding Then
            Dim n As Integer = 1
            If (FEFirstNodeBearingLeft > 0) AndAlso (FEFirstNodeBearingLeft <> n) Then
                SetLineLoad(3, Loads.gBal(Lineload.kN_m), 0, 0, eLineLoadSide.Totale_Verteilungslänge_g, False, n, FEFirstNodeBearingLeft, 1, "Geländer", "gGel")
            End If
            n = FEM.nK - FEM.nKy + 1
            If (FEFirstNodeBearingRight > 0) AndAlso (FEFirstNodeBearingRight <> n) Then
                SetLineLoad(3, Loads.gBal(Lineload.kN_m), 0, 0, eLineLoadSide.Totale_Verteilungslänge_g, False, n, FEFirstNodeBearingRight, 1, "Geländer", "gGel")
            End If
        End If

#Region "Verkehreslast"
        ' The traffic split follows the same rule as in Case3GenDIN, here into cases 4 and 5.
        Dim sX As Double = FEM.Knoten(FEM.nK - FEM.nKy + 1).X - FEM.Knoten(1).X
        Dim sYLeft As Double = FEM.Knoten(FEM.nKy).Y - FEM.Knoten(1).Y
        Dim sYRight As Double = 0
        Dim xPart As Double = FEM.Knoten(1).X
        If FEFirstNodeBearingLeft > 0 Then
            sYRight = FEM.Knoten(FEFirstNodeBearingLeft).Y - FEM.Knoten(1).Y
        End If
        If sYRight > 0.1 Then
            SetPartAreaLoad(4, Loads.p(Distributedload.kN_m2), xPart, 0, xPart + sX, sYRight, "Flächenverkehrslast", "p")
            SetPartAreaLoad(5, Loads.p(Distributedload.kN_m2), xPart, sYRight, xPart + sX, sYLeft, "Flächenverkehrslast", "p")
        Else
            Dim yHalf As Double = FEM.Knoten(Convert.ToInt32(Math.Round(FEM.nKy / 2, MidpointRounding.AwayFromZero))).Y
            SetPartAreaLoad(4, Loads.p(Distributedload.kN_m2), xPart, 0, xPart + sX, yHalf, "Flächenverkehrslast", "p")
            SetPartAreaLoad(5, Loads.p(Distributedload.kN_m2), xPart, yHalf, xPart + sX, sYLeft, "Flächenverkehrslast", "p")
        End If


        ' Case 6 is created when there is an edge moment or any extra line load, even if mR is
        ' zero, so case 6 exists whenever case 7 may be used. With neither, no loads go into cases
        ' 6 or 7.
        If (Math.Abs(Loads.mR(LineMoment.kNm_m)) > FemGeneration.NullTolerance) Or Loads.ExtraLineLoadList.Count > 0 Then
            SetLineLoad(6, 0, Loads.mR(LineMoment.kNm_m), 0, eLineLoadSide.Globale_Z_Richtung_g, False, 0, 0, 0, "Randmoment", "mR")
            If Loads.gBalSurrounding Then
                Dim n As Integer = 1
                If (FEFirstNodeBearingLeft > 0) AndAlso (FEFirstNodeBearingLeft <> n) Then
                    SetLineLoad(6, 0, 0, -Loads.mR(LineMoment.kNm_m), eLineLoadSide.Totale_Verteilungslänge_g, False, n, FEFirstNodeBearingLeft, 1, "Randmoment", "mR")
                End If
                n = FEM.nK - FEM.nKy + 1
                If (FEFirstNodeBearingRight > 0) AndAlso (FEFirstNodeBearingRight <> n) Then
                    SetLineLoad(6, 0, 0, Loads.mR(LineMoment.kNm_m), eLineLoadSide.Totale_Verteilungslänge_g, False, n, FEFirstNodeBearingRight, 1, "Randmoment", "mR")
                End If
            End If

            ' Permanent parts go into case 1 with the slab weight, and live parts go into case 7
            ' and set HasExtraLiveLoads. A list with only permanent parts leaves the flag False.
            For i As Integer = 0 To Loads.ExtraLineLoadList.Count - 1
                If (Math.Abs(Loads.ExtraLineLoadList(i).g(Lineload.kN_m)) > FemGeneration.NullTolerance) Then
                    SetFreeLineLoad(1, Loads.ExtraLineLoadList(i).Direction.ToString, Loads.ExtraLineLoadList(i).x(Linear.m), Loads.ExtraLineLoadList(i).y(Linear.m), Loads.ExtraLineLoadList(i).l(Linear.m), Loads.ExtraLineLoadList(i).g(Lineload.kN_m), False, "zusätzliche Linienlast", "exlq")
                End If
                If (Math.Abs(Loads.ExtraLineLoadList(i).p(Lineload.kN_m)) > FemGeneration.NullTolerance) Then
                    SetFreeLineLoad(7, Loads.ExtraLineLoadList(i).Direction.ToString, Loads.ExtraLineLoadList(i).x(Linear.m), Loads.ExtraLineLoadList(i).y(Linear.m), Loads.ExtraLineLoadList(i).l(Linear.m), Loads.ExtraLineLoadList(i).p(Lineload.kN_m), False, "zusätzliche Linienlast", "exlp")
                    HasExtraLiveLoads = True
                End If
            Next
        End If
#End Region
    End Sub

    ''' <summary>
    ''' Reads the HasExtraLiveLoads value left by the last LoadGen, so it must be called after it.
    ''' Adds four rules when there is neither an edge moment nor an extra live load, and six rules
    ''' otherwise.
    ''' </summary>
    Public Overrides Sub CombiGen()
        Dim sf As PartialSafetyFactor_PL = Pos.Loads.GetComponent(Of PartialSafetyFactor_PL)()
        Dim ls As LoadsCase2To3 = Pos.Loads.GetComponent(Of LoadsCase2To3)()
        Dim lc As SellaVia.Calculation.LoadCombination
        Dim fs As SellaVia.FEM.FemBearingList = SellaVia.FEM.FemBearingList.GetInstance()
        Dim lObj As FentaVan.Calculation.ILoadCombination

        ' Rules that include the moment case 6 are added first. The moment test reads mR from the
        ' LoadsCase2To3 component.
        If (Math.Abs(ls.mR(LineMoment.kNm_m)) > FemGeneration.NullTolerance) Or HasExtraLiveLoads Then
            ' Without extra live loads the rules stop at case 6, and both traffic cases 4 and 5
            ' take sf.pSlab. The rule is added twice, once with sf.gSlab and once with 1 on case
            ' 1.
            If (HasExtraLiveLoads = False) Then
                lObj = New FentaVan.Calculation.LoadCombination()
                lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, sf.gSlab))
                lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(2, FentaVan.Calculation.ELoadCaseType.Rheological, sf.Cover))
                lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(3, FentaVan.Calculation.ELoadCaseType.Rheological, sf.Balustrade))
                lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(4, FentaVan.Calculation.ELoadCaseType.Rheological, sf.pSlab))
                lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(5, FentaVan.Calculation.ELoadCaseType.Rheological, sf.pSlab))
                lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(6, FentaVan.Calculation.ELoadCaseType.Rheological, sf.mR))
                lc = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{4}*L5?{5}*L6", sf.gSlab.ToString(nf), sf.Cover.ToString(nf), sf.Balustrade.ToString(nf), sf.pSlab.ToString(nf), sf.pSlab.ToString(nf), sf.mR.ToString(nf)), lObj)
                fs.CombinationRules.Add(lc)
                lObj = New FentaVan.Calculation.LoadCombination()
                lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, 1))
                lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(2, FentaVan.Calculation.ELoadCaseType.Rheological, sf.Cover))
                lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(3, FentaVan.Calculation.ELoadCaseType.Rheological, sf.Balustrade))
                lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(4, FentaVan.Calculation.ELoadCaseType.Rheological, sf.pSlab))
                lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(5, FentaVan.Calculation.ELoadCaseType.Rheological, sf.pSlab))
                lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(6, FentaVan.Calculation.ELoadCaseType.Rheological, sf.mR))
                lc = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{4}*L5?{5}*L6", 1.0.ToString(nf), sf.Cover.ToString(nf), sf.Balustrade.ToString(nf), sf.pSlab.ToString(nf), sf.pSlab.ToString(nf), sf.mR.ToString(nf)), lObj)
                fs.CombinationRules.Add(lc)
            Else
                ' Same pair as above, with case 7 added at factor sf.ExLineLoads.
                lObj = New FentaVan.Calculation.LoadCombination()
                lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, sf.gSlab))
                lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(2, FentaVan.Calculation.ELoadCaseType.Rheological, sf.Cover))
                lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(3, FentaVan.Calculation.ELoadCaseType.Rheological, sf.Balustrade))
                lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(4, FentaVan.Calculation.ELoadCaseType.Rheological, sf.pSlab))
                lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(5, FentaVan.Calculation.ELoadCaseType.Rheological, sf.pSlab))
                lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(6, FentaVan.Calculation.ELoadCaseType.Rheological, sf.mR))
                lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(7, FentaVan.Calculation.ELoadCaseType.Rheological, sf.ExLineLoads))
                lc = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{4}*L5?{5}*L6?{6}*L7", sf.gSlab.ToString(nf), sf.Cover.ToString(nf), sf.Balustrade.ToString(nf), sf.pSlab.ToString(nf), sf.pSlab.ToString(nf), sf.mR.ToString(nf), sf.ExLineLoads.ToString(nf)), lObj)
                fs.CombinationRules.Add(lc)
                lObj = New FentaVan.Calculation.LoadCombination()
                lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, 1))
                lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(2, FentaVan.Calculation.ELoadCaseType.Rheological, sf.Cover))
                lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(3, FentaVan.Calculation.ELoadCaseType.Rheological, sf.Balustrade))
                lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(4, FentaVan.Calculation.ELoadCaseType.Rheological, sf.pSlab))
                lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(5, FentaVan.Calculation.ELoadCaseType.Rheological, sf.pSlab))
                lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(6, FentaVan.Calculation.ELoadCaseType.Rheological, sf.mR))
                lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(7, FentaVan.Calculation.ELoadCaseType.Rheological, sf.ExLineLoads))
                lc = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{4}*L5?{5}*L6?{6}*L7", 1.0.ToString(nf), sf.Cover.ToString(nf), sf.Balustrade.ToString(nf), sf.pSlab.ToString(nf), sf.pSlab.ToString(nf), sf.mR.ToString(nf), sf.ExLineLoads.ToString(nf)), lObj)
                fs.CombinationRules.Add(lc)
            End If
        End If

        ' The next four rules are always added: a permanent-only pair over cases 1 to 3, then a
        ' pair over cases 1 to 5 with traffic but no moment. Each pair uses sf.gSlab and then 1 on
        ' case 1.
        lObj = New FentaVan.Calculation.LoadCombination()
        lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, sf.gSlab))
        lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(2, FentaVan.Calculation.ELoadCaseType.Rheological, sf.Cover))
        lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(3, FentaVan.Calculation.ELoadCaseType.Rheological, sf.Balustrade))
        lc = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3", sf.gSlab.ToString(nf), sf.Cover.ToString(nf), sf.Balustrade.ToString(nf)), lObj)
        fs.CombinationRules.Add(lc)
        'Permanent Lasten
        lObj = New FentaVan.Calculation.LoadCombination()
        lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, 1))
        lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(2, FentaVan.Calculation.ELoadCaseType.Rheological, sf.Cover))
        lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(3, FentaVan.Calculation.ELoadCaseType.Rheological, sf.Balustrade))
        lc = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3", 1.0.ToString(nf), sf.Cover.ToString(nf), sf.Balustrade.ToString(nf)), lObj)
        fs.CombinationRules.Add(lc)

        ' The label lists the factors in the order of the terms, so sf.pSlab appears twice, for L4
        ' and L5.
        lObj = New FentaVan.Calculation.LoadCombination()
        lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, sf.gSlab))
        lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(2, FentaVan.Calculation.ELoadCaseType.Rheological, sf.Cover))
        lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(3, FentaVan.Calculation.ELoadCaseType.Rheological, sf.Balustrade))
        lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(4, FentaVan.Calculation.ELoadCaseType.Rheological, sf.pSlab))
        lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(5, FentaVan.Calculation.ELoadCaseType.Rheological, sf.pSlab))
        lc = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{4}*L5", sf.gSlab.ToString(nf), sf.Cover.ToString(nf), sf.Balustrade.ToString(nf), sf.pSlab.ToString(nf), sf.pSlab.ToString(nf)), lObj)
        fs.CombinationRules.Add(lc)
        lObj = New FentaVan.Calculation.LoadCombination()
        lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Permanent, 1))
        lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(2, FentaVan.Calculation.ELoadCaseType.Rheological, sf.Cover))
        lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(3, FentaVan.Calculation.ELoadCaseType.Rheological, sf.Balustrade))
        lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(4, FentaVan.Calculation.ELoadCaseType.Rheological, sf.pSlab))
        lObj.SubLoadCaseTerms.Add(lObj.CreateNewLoadCaseTerm(5, FentaVan.Calculation.ELoadCaseType.Rheological, sf.pSlab))
        lc = New SellaVia.Calculation.LoadCombinationObjectTree(String.Format("{0}*L1?{1}*L2?{2}*L3?{3}*L4?{4}*L5", 1.0.ToString(nf), sf.Cover.ToString(nf), sf.Balustrade.ToString(nf), sf.pSlab.ToString(nf), sf.pSlab.ToString(nf)), lObj)
        fs.CombinationRules.Add(lc)
    End Sub

End Class
