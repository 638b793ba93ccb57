' Builds the finite-element input for a slab: the base class lays out the mesh constraint lines
' from the slab width and the bearing layout, picks the support nodes along one edge and sets the
' automatic slab weight, while the derived classes add the load cases and the load combinations.
' NetGen must run before BearGen, because BearGen reads the y constraint lines and the node grid
' that NetGen builds through SetNewRectangleSlab. The base LoadGen must run before a derived
' LoadGen, since it fills the protected Loads field. Supports and combination rules go into the
' shared FemBearingList instance.
Imports SellaVia.Measurement
Imports SellaVia.FEM
Imports FentaVan.Calculation
Imports SellaVia.Calculation
Imports HIT.Contract
Imports HIT.Project

''' <summary>
''' Hier wird die Basis geschaffen, wo in den kindern weiter entwickelt wird
''' Standard Lastfälle, welche immer vorkommen, werden hier bereits angelegt
''' </summary>
Public MustInherit Class Case2Gen
    Inherits FemGeneration
    'Loads
    Protected Loads As LoadsCase2To3


    Public Sub New(ByVal serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    '---------------------------------------------------------------------------

    Public Overrides Sub NetGen()

        '----------------------------------------------------------------
        'Setting the Net-Points in the Constraintline-List
        '----------------------------------------------------------------
        MyBase.NetGen()

        Dim LList As ConstraintLineList
        LList = FemModeling.LineList

        Clear()

        '----------------------------------------------------------------
        'Setting the Net-Points in the Constraintline-List
        '----------------------------------------------------------------
        Dim Bear As HitBearingBase
        Bear = DirectCast(Me.Pos.Bearing.GetComponent(Of HitBearingBase), HitBearingBase)

        Dim Geometry As Case2SlabGeometrie
        Geometry = DirectCast(Me.Pos.Geometry.GetComponent(Of Case2SlabGeometrie), Case2SlabGeometrie)
        ' One-piece bearing: as the running sum B shows, a delta line carries a length and an
        ' absolute line carries an end coordinate. With width 2.0, NotchStart 0.1 and NotchEnd
        ' 0.2, the lines are 0 to 0.1, then 0.1 plus 1.7, and then 1.8 to 2.0 absolute. That puts
        ' mesh lines at the bearing ends.
        If Bear.Piece = BearingPieceType.OnePiece Then
            Dim B As Double = 0.0#
            LList.LineListX.Add(New ConstraintLine(B, Bear.NotchStart(Linear.m), ConstraintLine.ValueType.delta))
            B += Bear.NotchStart(Linear.m)
            LList.LineListX.Add(New ConstraintLine(B, Geometry.B(Linear.m) - Bear.NotchStart(Linear.m) - Bear.NotchEnd(Linear.m), ConstraintLine.ValueType.delta))
            B += (Geometry.B(Linear.m) - Bear.NotchStart(Linear.m) - Bear.NotchEnd(Linear.m))
            ' With NotchEnd zero, B reaches the full width and no closing strip is added.
            If B < Geometry.B(Linear.m) Then
                LList.LineListX.Add(New ConstraintLine(B, Geometry.B(Linear.m), ConstraintLine.ValueType.absolute))
            End If

        Else

            ' Each part's x0 is a gap measured from the end of the previous part, not from the
            ' slab origin. Parts (x0 0.1, l 1.0) and (x0 0.2, l 0.5) give lines starting at 0,
            ' 0.1, 1.1 and 1.3, leaving B = 1.8; a width of 2.0 then adds the absolute strip 1.8
            ' to 2.0.
            Dim partList As BearingPartList = DirectCast(Me.Pos.Bearing.GetComponent(Of HitBearingBase), HitBearingBase).XBearingParts
            Dim B As Double = 0.0#
            For i As Integer = 0 To partList.Count - 1
                Dim p As IBearingPart = partList(i)
                LList.LineListX.Add(New ConstraintLine(B, p.x0(Linear.m), ConstraintLine.ValueType.delta))
                B += p.x0(Linear.m)
                LList.LineListX.Add(New ConstraintLine(B, p.l(Linear.m), ConstraintLine.ValueType.delta))
                B += p.l(Linear.m)
            Next
            If B < Geometry.B(Linear.m) Then
                LList.LineListX.Add(New ConstraintLine(B, Geometry.B(Linear.m), ConstraintLine.ValueType.absolute))
            End If

        End If


        Dim L As Double = Geometry.L(Linear.m)

        ' The same sum ty + IsoWidth is used in BearGen as OffSet_MX when the offset option is on.
        ' So the extra length goes either into the mesh or into the bearing offset, not into both.
        If (ProgramProperties.FEM_with_Offset.UseOffset = False) Then
            L += Geometry.ty(Linear.m) + IsoWidth.Value(Linear.m)
        End If

        LList.LineListY.Add(New ConstraintLine(0.0#, L, ConstraintLine.ValueType.absolute))  ' One Element in y-Direction

        ' Must come after all lines are added, because node and element counts are derived from
        ' the lines at this call.
        FemModeling.SetNewRectangleSlab()

    End Sub
    '-------------------------------------------------------------------------------------
    Public Overrides Sub BearGen()
        'Supports
        Dim Tmp = FemModeling.LineList.LineListY.Item(FemModeling.LineList.LineListY.Count - 1).xE
        Dim Bear As HitBearingBase = DirectCast(Me.Pos.Bearing.GetComponent(Of HitBearingBase), HitBearingBase)
        Dim BearList As FemBearingList = FemBearingList.GetInstance

        Dim Geometry As Case2SlabGeometrie = DirectCast(Me.Pos.Geometry.GetComponent(Of Case2SlabGeometrie), Case2SlabGeometrie)


        ' One bearing covers the unnotched length, widened by DistanceTolerance on each side so
        ' that nodes lying exactly on its ends are caught despite rounding.
        If Bear.Piece = BearingPieceType.OnePiece Then
            ' Lagerparameter  -------------------------------

            Dim Nx As Double
            Dim Nx0 As Double
            Dim knotenTmp As SellaVia.FEM.FiniteElemente.KnotenType
            Dim fBear As FemBearing
            Dim i As Integer

            Nx = Me.DistanceTolerance
            Nx0 = Bear.NotchStart(Linear.m)
            fBear = New FemBearing
            BearList.Bearing.Add(fBear)
            fBear.TYP = FemBearing.eTypeLager.Vertical_Me_Fx
            fBear.PresageChange_MX = True
            ' The offset defaults to ty + IsoWidth, matching the mesh extension NetGen skips when
            ' this option is on; a manual offset replaces it.
            If (ProgramProperties.FEM_with_Offset.UseOffset = True) Then
                Dim OffSet As Double = Geometry.ty(Linear.m) + Me.IsoWidth.Value(Linear.m)
                If (ProgramProperties.FEM_with_Offset.UseManualOffset = True) Then
                    OffSet = ProgramProperties.FEM_with_Offset.ManualOffset.Value(Linear.m)
                End If
                fBear.OffSet_MX = OffSet
            End If
            ' Seitlich zu 'Not eine Tollleranz zum Lagerpunkt
            Dim Nx1 As Double = Nx0 - Nx
            ' With NotchStart 0.1, width 2.0, NotchEnd 0.2 and tolerance 0.01, the node window is
            ' 0.09 to 1.81.
            Dim Nx2 As Double = Nx0 + Geometry.B(Linear.m) - Bear.NotchStart(Linear.m) - Bear.NotchEnd(Linear.m) + Nx

            ' Abfragen der Knoten
            For i = 1 To Me.FEM.nKx
                ' Nodes are numbered column by column in x with y running inside each column, so
                ' nKy*i is the node with the largest y in column i. With nKy = 2 and i = 3 this is
                ' node 6, so the supports lie along the edge y = L.
                knotenTmp = Me.FEM.Knoten(Me.FEM.nKy * i)
                ' Columns are visited in increasing x, so the loop stops at the first node beyond
                ' Nx2.
                If knotenTmp.X >= Nx1 Then
                    If knotenTmp.X <= Nx2 Then
                        fBear.Add(Me.FEM.nKy * i)
                    Else
                        Exit For
                    End If
                End If
            Next
        Else
            Dim partList As BearingPartList = DirectCast(Me.Pos.Bearing.GetComponent(Of HitBearingBase), HitBearingBase).XBearingParts

            ' Lagerparameter  -------------------------------
            Dim Nx As Double
            Dim Nx0 As Double
            Dim knotenTmp As SellaVia.FEM.FiniteElemente.KnotenType
            Dim i As Integer
            Dim Nx1 As Double
            Dim Nx2 As Double

            Nx = Me.DistanceTolerance
            ' Nx0 gets each part's gap added before the part is used and its length added after,
            ' so inside the loop it holds the part's absolute start.
            Nx0 = 0.0#
            For iPart As Integer = 0 To partList.Count - 1
                Dim p As IBearingPart = partList(iPart)
                Nx0 += p.x0(Linear.m)
                ' Unsupported parts create no bearing but still advance Nx0 through the length
                ' added at the end of the loop.
                If p.Support <> SupportType.Unsupported Then
                    Dim fBear As FemBearing
                    fBear = New FemBearing
                    BearList.Bearing.Add(fBear)
                    fBear.PresageChange_MX = True

                    ' Only hinged parts get the Fx type and the moment offset; every other
                    ' supported type becomes Vertikal_Me without an offset.
                    If p.Support = SupportType.Hinged Then
                        fBear.TYP = FemBearing.eTypeLager.Vertical_Me_Fx
                        If (ProgramProperties.FEM_with_Offset.UseOffset = True) Then
                            Dim OffSet As Double = Geometry.ty(Linear.m) + Me.IsoWidth.Value(Linear.m)
                            If (ProgramProperties.FEM_with_Offset.UseManualOffset = True) Then
                                OffSet = ProgramProperties.FEM_with_Offset.ManualOffset.Value(Linear.m)
                            End If
                            fBear.OffSet_MX = OffSet
                        End If

                    Else
                        fBear.TYP = FemBearing.eTypeLager.Vertikal_Me

                    End If
                    ' Seitlich zu 'Not eine Tollleranz zum Lagerpunkt
                    Nx1 = Nx0 - Nx
                    Nx2 = Nx0 + p.l(Linear.m) + Nx

                    ' Abfragen der Knoten
                    For i = 1 To Me.FEM.nKx
                        knotenTmp = Me.FEM.Knoten(Me.FEM.nKy * i)
                        If knotenTmp.X >= Nx1 Then
                            If knotenTmp.X <= Nx2 Then
                                fBear.Add(Me.FEM.nKy * i)
                            Else
                                Exit For
                            End If
                        End If
                    Next
                End If
                Nx0 += p.l(Linear.m)
            Next

            ' Pre und Post zuweisung
            For i = 0 To BearList.Bearing.Count - 1
                ' Two bearings are linked when the last node of one equals the first node of the
                ' other, which happens when parts touch and the tolerance window catches the
                ' shared node. If bearing A holds nodes 4, 6, 8 and bearing B holds 8, 10, then A
                ' gets PostLager = B's index and B gets PreLager = A's index. KnotenNr is read
                ' here with indices 1 and Count.
                For j As Integer = 0 To BearList.Bearing.Count - 1
                    If i <> j Then
                        If BearList.Bearing(i).KnotenNr(BearList.Bearing(i).Count) = BearList.Bearing(j).KnotenNr(1) Then
                            BearList.Bearing(i).PostLager = j
                        ElseIf BearList.Bearing(i).KnotenNr(1) = BearList.Bearing(j).KnotenNr(BearList.Bearing(j).Count) Then
                            BearList.Bearing(i).PreLager = j
                        End If
                    End If
                Next
            Next
        End If
    End Sub

    Public Overrides Sub LoadGen()
        ' Kept in the protected field, so the derived LoadGen can read it after calling this
        ' method.
        Loads = DirectCast(Me.Pos.Loads.GetComponent(Of LoadsCase2To3), LoadsCase2To3)
        Dim Geo As hHitGeometry = DirectCast(Me.Pos.Geometry.GetComponent(Of hHitGeometry), hHitGeometry)

        ' The automatic weight overwrites any entered value: h = 0.25 m gives 0.25 * 25 = 6.25
        ' kN/m2.
        If Loads.gSlabAuto Then
            Loads.gSlab(Distributedload.kN_m2) = Geo.h(Linear.m) * 25.0#
        End If
    End Sub

End Class

''' <summary>
''' Load case 1 receives the slab weight, the cover, the railing loads and the g part of the extra
''' line loads. Case 2 receives the area load p, and case 3 the edge moment.
''' </summary>
<FemGenerationAttribute(1, "Case2", "DIN, ÖNorm97")> Public Class Case2GenDIN : Inherits Case2Gen

    Public Sub New(ByVal serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    Public Overrides Sub LoadGen()
        ' Runs first so that Loads is set and gSlab is already recalculated before it is applied.
        MyBase.LoadGen()

        FemModeling.SetAreaLoad(1, Loads.gSlab(Distributedload.kN_m2), "Platteneigengewicht", "gSlab")
        FemModeling.SetAreaLoad(1, Loads.gCover(Distributedload.kN_m2), "Belagsgewicht", "gCover")
        ' The railing load always goes on side X12; the two Y sides get it only when
        ' gBalSurrounding is set.
        FemModeling.SetLineLoad(1, Loads.gBal(Lineload.kN_m), 0.0, 0.0, SellaVia.FEM.FemModeling.eLineLoadSide.X12, False, 0, 0, 0, "Geländer", "gGel")
        If (Loads.gBalSurrounding = True) Then
            FemModeling.SetLineLoad(1, Loads.gBal(Lineload.kN_m), 0.0, 0.0, SellaVia.FEM.FemModeling.eLineLoadSide.Y01, False, 0, 0, 0, "Geländer", "gGel")
            FemModeling.SetLineLoad(1, Loads.gBal(Lineload.kN_m), 0.0, 0.0, SellaVia.FEM.FemModeling.eLineLoadSide.Y10, False, 0, 0, 0, "Geländer", "gGel")
        End If


        ' Extra p-line loads go to case 3, or to case 4 once an edge moment exists, since case 3
        ' then carries the moment.
        Dim IProb As Integer = 3
        If (Math.Abs(Loads.mR(LineMoment.kNm_m)) > NullTolerance) Then
            IProb = 4
        End If
        ' One entry can yield two free line loads: g into case 1 and p into IProb. A component at
        ' or below NullTolerance is skipped.
        For i As Integer = 0 To Loads.ExtraLineLoadList.Count - 1
            If (Math.Abs(Loads.ExtraLineLoadList(i).g(Lineload.kN_m)) > NullTolerance) Then
                FemModeling.SetFreeLineLoad(1, Loads.ExtraLineLoadList(i).Direction.ToString, Loads.ExtraLineLoadList(i).x(Linear.m), Loads.ExtraLineLoadList(i).y(Linear.m), Loads.ExtraLineLoadList(i).l(Linear.m), Loads.ExtraLineLoadList(i).g(Lineload.kN_m), False, "zusätzliche Linienlast", "exlq")
            End If
            If (Math.Abs(Loads.ExtraLineLoadList(i).p(Lineload.kN_m)) > NullTolerance) Then
                FemModeling.SetFreeLineLoad(IProb, Loads.ExtraLineLoadList(i).Direction.ToString, Loads.ExtraLineLoadList(i).x(Linear.m), Loads.ExtraLineLoadList(i).y(Linear.m), Loads.ExtraLineLoadList(i).l(Linear.m), Loads.ExtraLineLoadList(i).p(Lineload.kN_m), False, "zusätzliche Linienlast", "exlp")
            End If
        Next

        FemModeling.SetAreaLoad(2, Loads.p(Distributedload.kN_m2), "Flächenverkehrslast", "p")

        If (Math.Abs(Loads.mR(LineMoment.kNm_m)) > NullTolerance) Then
            FemModeling.SetLineLoad(3, 0.0, Loads.mR(LineMoment.kNm_m), 0.0, SellaVia.FEM.FemModeling.eLineLoadSide.X12, False, 0, 0, 0, "Randmoment", "mR")
            If (Loads.gBalSurrounding = True) Then
                ' The edge moment is negated on side Y01 and kept as is on Y10.
                FemModeling.SetLineLoad(3, 0.0, 0, -1.0 * Loads.mR(LineMoment.kNm_m), SellaVia.FEM.FemModeling.eLineLoadSide.Y01, False, 0, 0, 0, "Randmoment", "mR")
                FemModeling.SetLineLoad(3, 0.0, 0, Loads.mR(LineMoment.kNm_m), SellaVia.FEM.FemModeling.eLineLoadSide.Y10, False, 0, 0, 0, "Randmoment", "mR")
            End If
        End If
    End Sub

    Public Overrides Sub CombiGen()
        Dim Loads As LoadsCase2To3 = DirectCast(Me.Pos.Loads.GetComponent(Of LoadsCase2To3), LoadsCase2To3)

        Dim loadCombi As SellaVia.Calculation.LoadCombination = New SellaVia.Calculation.LoadCombination
        ' The label lists every load case; maxLF = 4 gives L1?L2?L3?L4. It must describe the same
        ' cases as the terms built in cCombi below.
        Dim sCombi As String = "L1"
        For i As Integer = 2 To Me.FEM.maxLF
            sCombi &= "?L" & i.ToString
        Next

        Dim cCombi As FentaVan.Calculation.ILoadCombination
        cCombi = New FentaVan.Calculation.LoadCombination
        ' First rule: case 1 as Normal and every further case as Leit, all with factor 1.0.
        cCombi.SubLoadCaseTerms.Add(cCombi.CreateNewLoadCaseTerm(1, ELoadCaseType.Normal, 1.0))
        For i As Integer = 2 To Me.FEM.maxLF
            cCombi.SubLoadCaseTerms.Add(cCombi.CreateNewLoadCaseTerm(i, ELoadCaseType.Leit, 1.0))
        Next

        loadCombi = New LoadCombinationObjectTree(sCombi, cCombi)
        Dim BearsList As FemBearingList = FemBearingList.GetInstance
        BearsList.CombinationRules.Add(loadCombi)


        ' Second rule: the same cases, with the Leit factors reduced to 0.5.
        cCombi = New FentaVan.Calculation.LoadCombination
        cCombi.SubLoadCaseTerms.Add(cCombi.CreateNewLoadCaseTerm(1, ELoadCaseType.Normal, 1.0))
        For i As Integer = 2 To Me.FEM.maxLF
            cCombi.SubLoadCaseTerms.Add(cCombi.CreateNewLoadCaseTerm(i, ELoadCaseType.Leit, 0.5))
        Next

        ' With maxLF = 3 the template becomes L1?{0}*L2?{0}*L3. Every {0} is then filled with 0.5,
        ' formatted by nf.
        sCombi = "L1?{0}*L2"
        For i As Integer = 3 To Me.FEM.maxLF
            sCombi &= "?{0}*L" & i.ToString
        Next
        loadCombi = New LoadCombinationObjectTree(String.Format(sCombi, (0.5).ToString(nf)), cCombi)
        BearsList.CombinationRules.Add(loadCombi)
    End Sub

End Class

''' <summary>
''' Inherits the load cases of Case2GenDIN and replaces only the combinations with factors read from
''' PartialSafetyFactor_gp.
''' </summary>
<FemGenerationAttribute(1, "Case2", "DIN 1045-1, DIN 1045-1 (2006), DIN 1045-1 HIT2, BEL, SIA 162, SIA 262, SIA 262 HIT2, BS, BEL HIT2, BS HIT2, EC2 CZ HIT2, A HIT2, ETA HIT2")> _
Public Class Case2GenGP : Inherits Case2GenDIN

    Public Sub New(ByVal serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    Public Overrides Sub CombiGen()
        ' Calculation of the Limit State
        Dim SafetyFactor As PartialSafetyFactor_gp = DirectCast(Me.Pos.Loads.GetComponent(Of PartialSafetyFactor_gp), PartialSafetyFactor_gp)
        '-------------------------------------------------------------------------

        Dim Loads As LoadsCase2To3 = DirectCast(Me.Pos.Loads.GetComponent(Of LoadsCase2To3), LoadsCase2To3)

        Dim loadCombi As SellaVia.Calculation.LoadCombination
        Dim bearList As FemBearingList = FemBearingList.GetInstance
        Dim sCombi As String = String.Empty
        Dim cCombi As FentaVan.Calculation.ILoadCombination


        '-------------------------------------------------------------------------------------
        'Bemessung
        If (Me.FEM.maxLF = 2) Then
            ' With maxLF = 4 the other branch gives {0}*L1+{1}*(L2?L3?L4): the first case is added
            ' to the group of all later cases.
            sCombi = "{0}*L1?{1}*L2"
        Else
            sCombi = "{0}*L1+{1}*(L2"
            For i As Integer = 3 To Me.FEM.maxLF
                sCombi &= "?L" & i.ToString
            Next
            sCombi &= ")"
        End If

        cCombi = New FentaVan.Calculation.LoadCombination
        ' Design rule: the permanent-case factor g and the variable-case factor p.
        cCombi.SubLoadCaseTerms.Add(cCombi.CreateNewLoadCaseTerm(1, ELoadCaseType.Normal, SafetyFactor.g))
        For i As Integer = 2 To Me.FEM.maxLF
            cCombi.SubLoadCaseTerms.Add(cCombi.CreateNewLoadCaseTerm(i, ELoadCaseType.Leit, SafetyFactor.p))
        Next
        loadCombi = New LoadCombinationObjectTree(String.Format(sCombi, SafetyFactor.g.ToString(nf), SafetyFactor.p.ToString(nf)), cCombi)
        bearList.CombinationRules.Add(loadCombi)

        ' Second design rule: case 1 at factor 1 with the same p factor. It reuses the same
        ' template.
        cCombi = New FentaVan.Calculation.LoadCombination
        cCombi.SubLoadCaseTerms.Add(cCombi.CreateNewLoadCaseTerm(1, ELoadCaseType.Normal, 1.0#))
        For i As Integer = 2 To Me.FEM.maxLF
            cCombi.SubLoadCaseTerms.Add(cCombi.CreateNewLoadCaseTerm(i, ELoadCaseType.Leit, SafetyFactor.p))
        Next
        loadCombi = New LoadCombinationObjectTree(String.Format(sCombi, (1).ToString(nf), SafetyFactor.p.ToString(nf)), cCombi)
        bearList.CombinationRules.Add(loadCombi)

        '-------------------------------------------------------------------------------------
        'Gebrauchstauglichkeit
        cCombi = New FentaVan.Calculation.LoadCombination
        ' Serviceability rule: case 1 at 1.0 and every later case at 0.3.
        cCombi.SubLoadCaseTerms.Add(cCombi.CreateNewLoadCaseTerm(1, ELoadCaseType.Normal, 1.0#))
        For i As Integer = 2 To Me.FEM.maxLF
            cCombi.SubLoadCaseTerms.Add(cCombi.CreateNewLoadCaseTerm(i, ELoadCaseType.Leit, 0.3))
        Next
        loadCombi = New LoadCombinationObjectTree(String.Format(sCombi, (1).ToString(nf), 0.3), cCombi)
        bearList.CombinationRules.Add(loadCombi)
    End Sub

End Class
