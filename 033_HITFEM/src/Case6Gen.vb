' Builds the finite-element model, loads and combinations for the Case6 cantilever slab. NetGen
' lays out mesh constraint lines from the slab geometry and the bearing parts, then creates the
' mesh. BearGen attaches rear bearings and a front support row to mesh nodes, and records that
' row's end nodes in two shared fields. Case6GenDIN splits the dead and live area loads into two
' strips at the recorded node, so BearGen must run before its LoadGen. Case6GenDIN and Case6GenGP
' combine all cases up to FEM.maxLF, either unfactored or with partial safety factors.
Imports SellaVia.Common
Imports SellaVia.FEM
Imports HIT.Project
Imports SellaVia.Calculation
Imports SellaVia.Measurement


''' <summary>
''' Base for the Case6 generators; only the derived classes carry a FemGeneration attribute.
''' </summary>
Public MustInherit Class Case6Gen
    Inherits FemGeneration

    Protected Loads As LoadsCase4To6
    ''' <summary>
    ''' These two fields hold the node numbers at the two ends of the front support from the last
    ''' BearGen run; 0 means none was recorded, which Case6GenDIN.LoadGen treats as having no split
    ''' node.
    ''' </summary>
    Protected FEFirstNodeBearingLeft As Integer
    Protected FEFirstNodeBearingRight As Integer

    Public Sub New(ByVal serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)

        FEFirstNodeBearingLeft = 0
        FEFirstNodeBearingRight = 0

    End Sub

    ''' <summary>
    ''' LineListY receives the segment 0 to LengthX = L - LSt and, at the end, LengthX to the rear
    ''' position X, e.g. L = 2.0 and LSt = 0.3 give LengthX = 1.7; LineListX splits the width B by
    ''' the bearing layout.
    ''' </summary>
    Public Overrides Sub NetGen()


        MyBase.NetGen()

        Dim LineList As ConstraintLineList = FemModeling.LineList

        Clear()

        ' Kragarm V-Auflager 

        Dim Bear As HitBearingBase = CType(Pos.Bearing.GetComponent(Of HitBearingBase)(), HitBearingBase)
        Dim Slab As Case6SlabGeometrie = CType(Pos.Geometry.GetComponent(Of Case6SlabGeometrie)(), Case6SlabGeometrie)

        'X
        Dim LengthX As Double = Slab.L(Linear.m) - Slab.LSt(Linear.m)

        LineList.LineListY.Add(New ConstraintLine(0.0, LengthX, ConstraintLine.ValueType.absolute))

        'Y
        Dim X As Double = Slab.L(Linear.m)
        ' Without the offset option the rear line lies beyond L by ty plus the insulation width,
        ' e.g. L = 2.0, ty = 0.2 and IsoWidth = 0.08 give X = 2.28.
        If HIT.Contract.ProgramProperties.FEM_with_Offset.UseOffset = False Then
            X = X + Slab.ty(Linear.m) + IsoWidth.Value(Linear.m)
        End If

        ' A one-piece bearing gives the notch start and the supported width B - NotchStart -
        ' NotchEnd as delta lines, plus an absolute line up to B only when a notch end remains.
        ' For example, B = 3.0 with notches 0.2 and 0.3 gives 0.2, 2.5 and a line from 2.7 to 3.0.
        If Bear.Piece = BearingPieceType.OnePiece Then
            Dim SupportWidthStart As Double = 0.0

            LineList.LineListX.Add(New ConstraintLine(SupportWidthStart, Bear.NotchStart(Linear.m), ConstraintLine.ValueType.delta))
            SupportWidthStart = SupportWidthStart + Bear.NotchStart(Linear.m)
            LineList.LineListX.Add(New ConstraintLine(SupportWidthStart, Slab.B(Linear.m) - Bear.NotchStart(Linear.m) - Bear.NotchEnd(Linear.m), ConstraintLine.ValueType.delta))
            SupportWidthStart = SupportWidthStart + Slab.B(Linear.m) - Bear.NotchStart(Linear.m) - Bear.NotchEnd(Linear.m)
            If SupportWidthStart < Slab.B(Linear.m) Then LineList.LineListX.Add(New ConstraintLine(SupportWidthStart, Slab.B(Linear.m), ConstraintLine.ValueType.absolute))

            ' A Fixed one-piece bearing takes the same rear-edge rule as a layout without any
            ' Hinged part: X is reset to L, plus half the insulation width when offsets are off,
            ' replacing the value set above.
            If Bear.OnePieceSupport = SupportType.Fixed Then
                'bei freier hinterer Stützung
                X = Slab.L(Linear.m)
                If HIT.Contract.ProgramProperties.FEM_with_Offset.UseOffset = False Then
                    X = X + IsoWidth.Value(Linear.m) / 2
                End If
            End If

        Else

            Dim BearList As BearingPartList = CType(Pos.Bearing.GetComponent(Of HitBearingBase)(), HitBearingBase).XBearingParts

            Dim SupportWidthStart As Double = 0.0
            ' Each part adds its gap x0 and then its length l as delta lines, and
            ' SupportWidthStart carries the running position so each part starts where the
            ' previous one ended. An empty list adds nothing here, and the whole width becomes the
            ' absolute line below.
            For ii = 0 To BearList.Count - 1
                'auf der X-Achse werden Unterzüge separat belegt, da sie je nach Höhe von oben oder unten stützen

                Dim BearingPart As IBearingPart = BearList(ii)

                LineList.LineListX.Add(New ConstraintLine(SupportWidthStart, BearingPart.x0(Linear.m), ConstraintLine.ValueType.delta))
                SupportWidthStart = SupportWidthStart + BearingPart.x0(Linear.m)

                LineList.LineListX.Add(New ConstraintLine(SupportWidthStart, BearingPart.l(Linear.m), ConstraintLine.ValueType.delta))
                SupportWidthStart = SupportWidthStart + BearingPart.l(Linear.m)

            Next

            If SupportWidthStart < Slab.B(Linear.m) Then LineList.LineListX.Add(New ConstraintLine(SupportWidthStart, Slab.B(Linear.m), ConstraintLine.ValueType.absolute))

            'Test ob es hinten Stützung gibt
            Dim bHa As Boolean = False
            ' Rear support counts as present as soon as one part is SupportType.Hinged.
            For i = 0 To BearList.Count - 1
                If BearList(i).Support = SupportType.Hinged Then
                    bHa = True
                    Exit For
                End If
            Next

            ' Without any Hinged part X falls back to L, or to L plus half the insulation width;
            ' the last Y line from LengthX to X and the mesh creation follow.
            If bHa = False Then
                'bei freier hinterer Stützung
                X = Slab.L(Linear.m)
                If HIT.Contract.ProgramProperties.FEM_with_Offset.UseOffset = False Then
                    X = X + IsoWidth.Value(Linear.m) / 2
                End If
            End If

        End If

        'Höhe berechnung der Unterstützung
        LineList.LineListY.Add(New ConstraintLine(LengthX, X, ConstraintLine.ValueType.absolute))

        'INternes Netz erzeugt
        FemModeling.SetNewRectangleSlab()

    End Sub

    ''' <summary>
    ''' Uses the mesh and LineList from NetGen. The rear bearings pick nodes nKy*iiX, the last node
    ''' of each of the nKx columns, by comparing their X with the bearing width ranges. The front
    ''' support takes the row through the node at (0, end of the first Y line). Both node fields are
    ''' reset first so a rerun does not keep values from an earlier run.
    ''' </summary>
    Public Overrides Sub BearGen()
        ' Auflagerpunkte  setzen

        ' X- Ausdehnung
        Dim xSw As Double = FemModeling.LineList.LineListY(FemModeling.LineList.LineListY.Count - 1).xE

        Dim bear As HitBearingCase6 = CType(Pos.Bearing.GetComponent(Of HitBearingCase6)(), HitBearingCase6)
        Dim BearingList As SellaVia.FEM.FemBearingList = SellaVia.FEM.FemBearingList.GetInstance()
        Dim NewBearing As SellaVia.FEM.FemBearing
        Dim Slab As Case2SlabGeometrie = CType(Pos.Geometry.GetComponent(Of Case2SlabGeometrie)(), Case2SlabGeometrie)

        FEFirstNodeBearingLeft = 0
        FEFirstNodeBearingRight = 0

        If bear.Piece = BearingPieceType.OnePiece Then
            Dim X1, X2 As Double
            Dim ToleranzFE As Double = DistanceTolerance
            Dim XStart As Double = bear.NotchStart(Linear.m)

            NewBearing = New SellaVia.FEM.FemBearing
            BearingList.Bearing.Add(NewBearing)

            ' Hinged becomes Gelenkig with PresageChange_MX set; with offsets on, OffSet_MX is ty
            ' + IsoWidth unless a manual offset replaces it.
            If bear.OnePieceSupport = SupportType.Hinged Then
                NewBearing.TYP = SellaVia.FEM.FemBearing.eTypeLager.Gelenkig
                NewBearing.PresageChange_MX = True
                If HIT.Contract.ProgramProperties.FEM_with_Offset.UseOffset Then
                    Dim OffsetValue As Double = Slab.ty(Linear.m) + IsoWidth.Value(Linear.m)
                    If HIT.Contract.ProgramProperties.FEM_with_Offset.UseManualOffset Then
                        ' angenommen, dass Offset absolut gemessen wird
                        OffsetValue = HIT.Contract.ProgramProperties.FEM_with_Offset.ManualOffset.Value(Linear.m)
                    End If
                    NewBearing.OffSet_MX = OffsetValue
                End If
            Else
                NewBearing.TYP = SellaVia.FEM.FemBearing.eTypeLager.Gebettet
            End If

            ' The node window is the supported width widened by DistanceTolerance on both sides,
            ' so nodes on its edges are kept, e.g. NotchStart 0.2 and supported width 2.5 give 0.2
            ' - tol to 2.7 + tol.
            X1 = XStart - ToleranzFE
            X2 = XStart + Slab.B(Linear.m) - bear.NotchStart(Linear.m) - bear.NotchEnd(Linear.m) + ToleranzFE

            Dim sw As SellaVia.FEM.FiniteElemente.KnotenType
            ' Nodes before X1 are passed over, and the loop stops at the first node past X2, which
            ' relies on X growing with the column index.
            For iiX = 1 To Me.FEM.nKx
                sw = Me.FEM.Knoten(FEM.nKy * iiX)
                If sw.X >= X1 Then
                    If sw.X <= X2 Then
                        'BearingList Nodes hinzufügen
                        NewBearing.Add(FEM.nKy * iiX)
                    Else
                        Exit For
                    End If
                End If
            Next

        Else
            ' Aufteilung
            '-------------------------------------------------------------------------------------------------------------
            Dim BearList As BearingPartList = CType(Pos.Bearing.GetComponent(Of HitBearingBase)(), HitBearingBase).XBearingParts

            Dim X1, X2 As Double
            Dim ToleranzFE As Double = DistanceTolerance
            Dim SupportWidthStart As Double

            SupportWidthStart = 0.0

            Dim sw As SellaVia.FEM.FiniteElemente.KnotenType
            For i = 0 To BearList.Count - 1
                Dim bp As IBearingPart = BearList(i)
                ' x0 is added before the support test and l after it, so Unsupported parts create
                ' no bearing but still shift later parts. For example, parts (x0 0.1, l 1.0) and
                ' (x0 0.5, l 0.8) give windows 0.1 to 1.1 and 1.6 to 2.4, each widened by the
                ' tolerance.
                SupportWidthStart = SupportWidthStart + bp.x0(Linear.m)
                If Not bp.Support = SupportType.Unsupported Then
                    NewBearing = New SellaVia.FEM.FemBearing
                    BearingList.Bearing.Add(NewBearing)

                    If bp.Support = SupportType.Hinged Then
                        NewBearing.TYP = SellaVia.FEM.FemBearing.eTypeLager.Gelenkig
                        NewBearing.PresageChange_MX = True
                        If HIT.Contract.ProgramProperties.FEM_with_Offset.UseOffset Then
                            Dim OffsetValue As Double = Slab.ty(Linear.m) + IsoWidth.Value(Linear.m)
                            If HIT.Contract.ProgramProperties.FEM_with_Offset.UseManualOffset Then
                                ' annahme, dass offset absolut gemessen wird
                                OffsetValue = HIT.Contract.ProgramProperties.FEM_with_Offset.ManualOffset.Value(Linear.m)
                            End If
                            NewBearing.OffSet_MX = OffsetValue
                        End If
                    Else
                        NewBearing.TYP = SellaVia.FEM.FemBearing.eTypeLager.Gebettet
                    End If

                    X1 = SupportWidthStart - ToleranzFE
                    X2 = SupportWidthStart + bp.l(Linear.m) + ToleranzFE

                    For iiX = 1 To Me.FEM.nKx
                        sw = Me.FEM.Knoten(FEM.nKy * iiX)
                        If sw.X >= X1 Then
                            If sw.X <= X2 Then
                                'BearingList Nodes hinzufügen
                                NewBearing.Add(FEM.nKy * iiX)
                            Else
                                Exit For
                            End If
                        End If
                    Next
                End If
                SupportWidthStart = SupportWidthStart + bp.l(Linear.m)
            Next

        End If

        ' Freies Ende  Finden
        '-----------------------------------------------------------------------------------------

        Dim LineList As ConstraintLineList = FemModeling.LineList
        Dim tmp As Integer

        ' The front row is found through the node at x 0.0 and y equal to the end of the first Y
        ' constraint line, i.e. LengthX; any result not above 0 counts as not found and raises the
        ' exception below.
        tmp = Me.FEM.GetNoteNrOnXY(0.0, LineList.LineListY(0).xE, DistanceTolerance)

        If tmp > 0 Then

            'stützende Elemente auswählen
            '----------------------------------------
            If bear.PointSupport Then

                ' Point support: two point bearings at the row's ends, tmp in the first column and
                ' nK - nKy + tmp in the last, e.g. nKy = 7, nKx = 10, nK = 70 and tmp = 3 give
                ' nodes 3 and 66.
                NewBearing = New SellaVia.FEM.FemBearing
                BearingList.Bearing.Add(NewBearing)
                NewBearing.TYP = SellaVia.FEM.FemBearing.eTypeLager.Punkt
                NewBearing.Add(tmp)

                Me.FEFirstNodeBearingLeft = tmp

                NewBearing = New SellaVia.FEM.FemBearing
                BearingList.Bearing.Add(NewBearing)
                NewBearing.TYP = SellaVia.FEM.FemBearing.eTypeLager.Punkt

                Me.FEFirstNodeBearingRight = Me.FEM.nK - Me.FEM.nKy + tmp
                NewBearing.Add(Me.FEFirstNodeBearingRight)
            Else

                ' One bedded bearing takes every node of the row, tmp + nKy*i for i from 0 to
                ' nKx-1, so with the numbers above nodes 3, 10, ..., 66; its end nodes are stored
                ' as in the point case.
                NewBearing = New SellaVia.FEM.FemBearing
                BearingList.Bearing.Add(NewBearing)
                NewBearing.TYP = SellaVia.FEM.FemBearing.eTypeLager.Gebettet

                ' der ganze Balken softens
                For i = 0 To Me.FEM.nKx - 1
                    NewBearing.Add(tmp + Me.FEM.nKy * i)
                Next

                Me.FEFirstNodeBearingLeft = tmp
                Me.FEFirstNodeBearingRight = tmp + Me.FEM.nKy * (Me.FEM.nKx - 1)

            End If

        Else
            Throw New Exception("Auflagerknoten für vordere Stützung nicht gefunden!")

        End If

    End Sub

    ''' <summary>
    ''' Only sets Loads and, when gSlabAuto is set, overwrites gSlab with h times 25.0, e.g. h =
    ''' 0.22 m gives 5.5 kN/m²; no load is applied here.
    ''' </summary>
    Public Overrides Sub LoadGen()

        Loads = CType(Pos.Loads.GetComponent(Of LoadsCase4To6)(), LoadsCase4To6)

        Dim hitgeom As hHitGeometry = CType(Pos.Geometry.GetComponent(Of hHitGeometry)(), hHitGeometry)


        'Eigengewicht aufbringen
        '-------------------------------------------------------------------------------------

        If Loads.gSlabAuto = True Then
            Loads.gSlab(Distributedload.kN_m2) = hitgeom.h(Linear.m) * 25.0
        End If


    End Sub


    ''' <summary>
    ''' Default rule: load case 1 alone with factor 1, added to the FemBearingList from GetInstance.
    ''' </summary>
    Public Overrides Sub CombiGen()
        Dim LC As FentaVan.Calculation.ILoadCombination

        LC = New FentaVan.Calculation.LoadCombination()
        LC.SubLoadCaseTerms.Add(LC.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Normal, 1))
        Dim Term As SellaVia.Calculation.LoadCombination = New SellaVia.Calculation.LoadCombination()
        Dim BearingList As SellaVia.FEM.FemBearingList = SellaVia.FEM.FemBearingList.GetInstance()

        Term = New LoadCombinationObjectTree("L1", LC)
        BearingList.CombinationRules.Add(Term)

    End Sub

End Class


'UNABHÄNGIG VON ÖNORM ODED DIN!!!
<FemGeneration(1, "Case6", "DIN, ÖNorm97")>
Public Class Case6GenDIN
    Inherits Case6Gen

    Public Sub New(ByVal serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)

    End Sub

    ''' <summary>
    ''' Self-weight and cover go to case 2 on the strip from 0 to the split line and to case 1 on
    ''' the rest, and railing loads go to case 2. The area live load goes to case 4 near the split
    ''' and case 3 beyond it, and the edge moment to case 5. Extra line loads go to case 1 for g and
    ''' to case 5 or 6 for p. The split depends on FEFirstNodeBearingLeft, so BearGen must have run.
    ''' </summary>
    Public Overrides Sub LoadGen()

        ' Sets Loads and, when automatic, gSlab, which every load below reads.
        MyBase.LoadGen()

        ' Lx is the X distance from node 1 to the first node of the last column, and Ly the Y
        ' distance from node 1 to the last node of the first column: the mesh extent.
        Dim Lx As Double = Me.FEM.Knoten(Me.FEM.nK - Me.FEM.nKy + 1).X - Me.FEM.Knoten(1).X
        Dim Ly As Double = Me.FEM.Knoten(Me.FEM.nKy).Y - Me.FEM.Knoten(1).Y

        Dim ZweiteZone As Double = 0.0

        Dim x As Double = Me.FEM.Knoten(1).X

        ' The split is the Y distance of the front-support node from node 1; it stays 0 when no
        ' node was recorded, and any value up to 0.1 falls back to the mid-column node below.
        If FEFirstNodeBearingLeft > 0 Then
            ZweiteZone = Me.FEM.Knoten(FEFirstNodeBearingLeft).Y - Me.FEM.Knoten(1).Y
        End If

        ' E.g. a front node at Y 1.7 with node 1 at 0 puts 0 to 1.7 in case 2 and 1.7 to Ly in
        ' case 1.
        If ZweiteZone > 0.1 Then

            FemModeling.SetPartAreaLoad(2,
                                            Loads.gSlab(Distributedload.kN_m2), x, 0.0,
                                            x + Lx, ZweiteZone,
                                            "Platteneigengewicht",
                                            "gSlab")

            FemModeling.SetPartAreaLoad(1,
                                            Loads.gSlab(Distributedload.kN_m2), x, ZweiteZone,
                                            x + Lx, Ly,
                                            "Platteneigengewicht",
                                            "gSlab")

            FemModeling.SetPartAreaLoad(2,
                                            Loads.gCover(Distributedload.kN_m2), x, 0.0,
                                            x + Lx, ZweiteZone,
                                            "Belagsgewicht",
                                            "gCover")

            FemModeling.SetPartAreaLoad(1,
                                            Loads.gCover(Distributedload.kN_m2), x, ZweiteZone,
                                            x + Lx, Ly,
                                            "Belagsgewicht",
                                            "gCover")
        Else
            ' Halves round away from zero, so nKy = 7 takes node 4, and nKy = 9 takes node
            ' 5.
            Dim Yk As Double = Me.FEM.Knoten(CInt(System.Math.Round(Me.FEM.nKy / 2, MidpointRounding.AwayFromZero))).Y

            FemModeling.SetPartAreaLoad(2,
                                            Loads.gSlab(Distributedload.kN_m2), x, 0.0,
                                            x + Lx, Yk,
                                            "Platteneigengewicht",
                                            "gSlab")

            FemModeling.SetPartAreaLoad(1,
                                            Loads.gSlab(Distributedload.kN_m2), x, Yk,
                                            x + Lx, Ly,
                                            "Platteneigengewicht",
                                            "gSlab")

            FemModeling.SetPartAreaLoad(2,
                                        Loads.gCover(Distributedload.kN_m2), x, 0.0,
                                        x + Lx, Yk,
                                        "Belagsgewicht",
                                        "gCover")

            FemModeling.SetPartAreaLoad(1,
                                        Loads.gCover(Distributedload.kN_m2), x, Yk,
                                        x + Lx, Ly,
                                        "Belagsgewicht",
                                        "gCover")

        End If

        'Geländer
        FemModeling.SetLineLoad(2, Loads.gBal(Lineload.kN_m), 0, 0, SellaVia.FEM.FemModeling.eLineLoadSide.Start,
                                False, 0, 0, 0, "Geländer", "gGel")
        ' The railing load always goes on the Start edge, and also on the left and right edges
        ' when gBalSurrounding is set, all in case 2.
        If Loads.gBalSurrounding = True Then
            FemModeling.SetLineLoad(2, Loads.gBal(Lineload.kN_m), 0, 0, SellaVia.FEM.FemModeling.eLineLoadSide.linker_Rand,
                                    False, 0, 0, 0, "Geländer", "gGel")
            FemModeling.SetLineLoad(2, Loads.gBal(Lineload.kN_m), 0, 0, SellaVia.FEM.FemModeling.eLineLoadSide.rechter_Rand,
                                    False, 0, 0, 0, "Geländer", "gGel")

        End If

        ' An edge moment above NullTolerance occupies case 5, so the extra live line loads move to
        ' case 6; otherwise they use case 5.
        Dim ii_LC_mR As Integer = CInt(IIf(System.Math.Abs(Loads.mR(LineMoment.kNm_m)) > NullTolerance, 6, 5))

        'Extra lineare Lasten aufbringen
        For ii = 0 To Loads.ExtraLineLoadList.Count - 1
            ' Components within NullTolerance of zero are skipped, so a line load with only g set
            ' adds nothing to the live case.
            If Math.Abs(Loads.ExtraLineLoadList(ii).g(Lineload.kN_m)) > NullTolerance Then
                FemModeling.SetFreeLineLoad(1,
                                            Loads.ExtraLineLoadList(ii).Direction.ToString,
                                            Loads.ExtraLineLoadList(ii).x(Linear.m),
                                            Loads.ExtraLineLoadList(ii).y(Linear.m),
                                            Loads.ExtraLineLoadList(ii).l(Linear.m),
                                            Loads.ExtraLineLoadList(ii).g(Lineload.kN_m), False, "zusätzliche Linienlast", "exlq")
            End If
            If Math.Abs(Loads.ExtraLineLoadList(ii).p(Lineload.kN_m)) > NullTolerance Then
                FemModeling.SetFreeLineLoad(ii_LC_mR,
                                            Loads.ExtraLineLoadList(ii).Direction.ToString,
                                            Loads.ExtraLineLoadList(ii).x(Linear.m),
                                            Loads.ExtraLineLoadList(ii).y(Linear.m),
                                            Loads.ExtraLineLoadList(ii).l(Linear.m),
                                            Loads.ExtraLineLoadList(ii).p(Lineload.kN_m), False, "zusätzliche Linienlast", "exlp")
            End If
        Next


        ' The live area load uses the same split as the dead loads: case 4 on the near strip and
        ' case 3 beyond it.
        If ZweiteZone > 0.1 Then

            FemModeling.SetPartAreaLoad(4,
                                            Loads.p(Distributedload.kN_m2), x, 0.0,
                                            x + Lx, ZweiteZone,
                                            "Flächenverkehrslast",
                                            "p")
            FemModeling.SetPartAreaLoad(3,
                                            Loads.p(Distributedload.kN_m2), x, ZweiteZone,
                                            x + Lx, Ly,
                                            "Flächenverkehrslast",
                                            "p")

        Else
            Dim Y As Double = Me.FEM.Knoten(CInt(System.Math.Round(Me.FEM.nKy / 2, MidpointRounding.AwayFromZero))).Y

            FemModeling.SetPartAreaLoad(4,
                                            Loads.p(Distributedload.kN_m2), x, 0.0,
                                            x + Lx, Y,
                                            "Flächenverkehrslast",
                                            "p")
            FemModeling.SetPartAreaLoad(3,
                                            Loads.p(Distributedload.kN_m2), x, Y,
                                            x + Lx, Ly,
                                            "Flächenverkehrslast",
                                            "p")

        End If


        ' The moment is applied when |mR| exceeds NullTolerance, matching the case choice
        ' above.
        If System.Math.Abs(Loads.mR(LineMoment.kNm_m)) > NullTolerance Then
            'Randmoment
            FemModeling.SetLineLoad(5, 0.0, Loads.mR(LineMoment.kNm_m), 0.0, SellaVia.FEM.FemModeling.eLineLoadSide.Start,
                                    False, 0, 0, 0, "Randmoment", "mR")

        End If


    End Sub

    ''' <summary>
    ''' One rule covers cases 1 to maxLF with factor 1, case 1 as Normal and the rest as Freie,
    ''' joined by "?" in the string, e.g. maxLF = 6 gives "L1?L2?L3?L4?L5?L6".
    ''' </summary>
    Public Overrides Sub CombiGen()
        Dim LCStr As String
        Dim LC As SellaVia.Calculation.LoadCombination = New SellaVia.Calculation.LoadCombination()
        Dim Term As FentaVan.Calculation.ILoadCombination
        Dim BearingList As SellaVia.FEM.FemBearingList = SellaVia.FEM.FemBearingList.GetInstance()

        LCStr = "L1"
        For i = 2 To FEM.maxLF
            LCStr = LCStr & "?L" & i.ToString
        Next


        Term = New FentaVan.Calculation.LoadCombination()
        Term.SubLoadCaseTerms.Add(Term.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Normal, 1))
        For i = 2 To FEM.maxLF
            Term.SubLoadCaseTerms.Add(Term.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.Freie, 1))
        Next

        LC = New LoadCombinationObjectTree(LCStr, Term)
        BearingList.CombinationRules.Add(LC)

    End Sub

End Class

<FemGeneration(1, "Case6", "DIN 1045-1, DIN 1045-1 (2006), DIN 1045-1 HIT2, ÖNorm01, BEL, SIA 162, SIA 262, SIA 262 HIT2, BS, BEL HIT2, BS HIT2, EC2 CZ HIT2, A HIT2, ETA HIT2")>
Public Class Case6GenGP
    Inherits Case6GenDIN

    Public Sub New(ByVal serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)

    End Sub

    ''' <summary>
    ''' Two rules share one string. In the first, cases 1 and 2 are Normal with factor g and cases 3
    ''' to maxLF are Freie with factor p. The second reuses the string with g formatted as 1.0 and
    ''' gives its first two terms factor 1.
    ''' </summary>
    Public Overrides Sub CombiGen()
        ' Teilsicherheiten
        Dim X As PartialSafetyFactor_gp = CType(Pos.Loads.GetComponent(Of PartialSafetyFactor_gp)(), PartialSafetyFactor_gp)
        Dim LC As SellaVia.Calculation.LoadCombination = New SellaVia.Calculation.LoadCombination()
        Dim BearingList As SellaVia.FEM.FemBearingList = SellaVia.FEM.FemBearingList.GetInstance()
        Dim LCStr As String

        ' Allgemeine Lastkombination
        '-----------------------------------------------------------------------

        LCStr = "{0}*(L1+L2)+{1}*("
        ' With maxLF = 6 the string becomes "{0}*(L1+L2)+{1}*(L3?L4?L5?L6)"; with maxLF below 3 no
        ' case is added and the parentheses stay empty.
        For i = 3 To FEM.maxLF
            If i = 3 Then
                LCStr = LCStr & "L" & i.ToString
            Else
                LCStr = LCStr & "?L" & i.ToString
            End If

        Next
        LCStr = LCStr & ")"

        Dim Term As FentaVan.Calculation.ILoadCombination = New FentaVan.Calculation.LoadCombination()
        Term.SubLoadCaseTerms.Add(Term.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Normal, X.g))
        Term.SubLoadCaseTerms.Add(Term.CreateNewLoadCaseTerm(2, FentaVan.Calculation.ELoadCaseType.Normal, X.g))
        For i = 3 To FEM.maxLF
            Term.SubLoadCaseTerms.Add(Term.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.Freie, X.p))
        Next

        LC = New LoadCombinationObjectTree(
                                           String.Format(LCStr, X.g.ToString(nf), X.p.ToString(nf)),
                                           Term)
        BearingList.CombinationRules.Add(LC)


        ' Kippkontrolle
        '-----------------------------------------------------------------------
        Term = New FentaVan.Calculation.LoadCombination()
        ' Tipping check: permanent cases 1 and 2 are unfactored, while the live cases keep factor
        ' p.
        Term.SubLoadCaseTerms.Add(Term.CreateNewLoadCaseTerm(1, FentaVan.Calculation.ELoadCaseType.Normal, 1))
        Term.SubLoadCaseTerms.Add(Term.CreateNewLoadCaseTerm(2, FentaVan.Calculation.ELoadCaseType.Normal, 1))
        For i = 3 To FEM.maxLF
            Term.SubLoadCaseTerms.Add(Term.CreateNewLoadCaseTerm(i, FentaVan.Calculation.ELoadCaseType.Freie, X.p))
        Next

        LC = New LoadCombinationObjectTree(
                                           String.Format(LCStr, 1.0.ToString(nf), X.p.ToString(nf)),
                                           Term)
        BearingList.CombinationRules.Add(LC)


    End Sub

End Class
