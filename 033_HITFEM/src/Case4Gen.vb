' Builds the finite element model for case 4 slabs: grid lines, bearings, self weight and one base
' combination. NetGen fills the x and y constraint line lists from the slab geometry and the
' bearing layout, then creates the rectangular slab. BearGen walks the resulting node grid and
' groups node numbers into FemBearing entries of the shared FemBearingList, so it must run after
' the net exists. LoadGen stores the position's loads in the Loads field and may overwrite the
' slab self weight. CombiGen adds a single rule, L1 at factor 1.0, to the same shared list.
Imports SellaVia.FEM
Imports SellaVia.Measurement
Imports FentaVan.Calculation
Imports HIT.Contract
Imports HIT.Project

Public MustInherit Class Case4Gen
    Inherits FemGeneration

#Region "Field"
    ''' <summary>
    ''' The loads of the current position
    ''' </summary>
    Protected Loads As HIT.Project.LoadsCase4To6
#End Region

#Region "Constructors"
    Public Sub New(serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub
#End Region

#Region "Methods"
    ''' <summary>
    ''' One-piece bearings take one line run per direction, with notches at start and end; other pieces
    ''' lay lines along the single bearing parts. Absolute lines take start and end, delta lines
    ''' take start and length.
    ''' </summary>
    Public Overrides Sub NetGen()
        MyBase.NetGen()
        Dim LineListe As ConstraintLineList = FemModeling.LineList
        Clear()

        Dim bearing As Project.HitBearingBase = Me.Pos.Bearing.GetComponent(Of Project.HitBearingBase)()
        Dim Geo As Project.Case4SlabGeometrie = Me.Pos.Geometry.GetComponent(Of Project.Case4SlabGeometrie)()
        If bearing.Piece = Project.BearingPieceType.OnePiece Then
            ' Example with B 3.0, tx 0.2, insulation 0.08 and NotchEnd 0.5: the offset model gives
            ' 2.5, a hinged support without offset gives 2.78, and a fixed support without offset
            ' gives 3.0 + 0.04 - 0.5 = 2.54.
            Dim firstSlabVerticalEndY = Geo.B(Linear.m) - bearing.NotchEnd(Linear.m)
            If Not ProgramProperties.FEM_with_Offset.UseOffset Then
                firstSlabVerticalEndY = Geo.B(Linear.m) + Geo.tx(Linear.m) + IsoWidth.Value(Linear.m) - bearing.NotchEnd(Linear.m)
            End If
            If bearing.OnePieceSupport = SupportType.Fixed And Not ProgramProperties.FEM_with_Offset.UseOffset Then
                firstSlabVerticalEndY = Geo.B(Linear.m) + IsoWidth.Value(Linear.m) / 2 - bearing.NotchEnd(Linear.m)
            End If
            LineListe.LineListX.Add(New ConstraintLine(0.0, firstSlabVerticalEndY, ConstraintLine.ValueType.absolute))
            ' A notch line is added only when NotchEnd exceeds 0.1 mm, so the x lines run 0 to the
            ' end value, then from there to the end value plus NotchEnd.
            If bearing.NotchEnd(Linear.mm) > 0.1 Then
                LineListe.LineListX.Add(New ConstraintLine(firstSlabVerticalEndY, firstSlabVerticalEndY + bearing.NotchEnd(Linear.m), ConstraintLine.ValueType.absolute))
            End If
            ' Built like the x end above, using L, ty and NotchStart.
            Dim leftSlabHorizontalBeginY = Geo.L(Linear.m) - bearing.NotchStart(Linear.m)
            If Not ProgramProperties.FEM_with_Offset.UseOffset Then
                leftSlabHorizontalBeginY = Geo.L(Linear.m) + Geo.ty(Linear.m) + IsoWidth.Value(Linear.m) - bearing.NotchStart(Linear.m)
            End If
            If bearing.OnePieceSupport = SupportType.Fixed And Not ProgramProperties.FEM_with_Offset.UseOffset Then
                leftSlabHorizontalBeginY = Geo.L(Linear.m) + IsoWidth.Value(Linear.m) / 2 - bearing.NotchStart(Linear.m)
            End If
            ' In y, the optional notch line comes first, from 0 to NotchStart. The main line then
            ' runs from NotchStart to the begin value plus NotchStart; for example, L 4.0, ty 0.2,
            ' insulation 0.08 and NotchStart 0.3 give 0.3 to 4.28.
            If bearing.NotchStart(Linear.mm) > 0.1 Then
                LineListe.LineListY.Add(New ConstraintLine(0.0, bearing.NotchStart(Linear.m), ConstraintLine.ValueType.absolute))
            End If
            LineListe.LineListY.Add(New ConstraintLine(bearing.NotchStart(Linear.m), leftSlabHorizontalBeginY + bearing.NotchStart(Linear.m), ConstraintLine.ValueType.absolute))
        Else
            ' This is the cantilever in x: tx plus the insulation width. It drops to half the
            ' insulation width when no part of XBearingParts is a Hinged support, and
            ' to zero with the offset model.
            Dim Kraganteil As Double = Geo.tx(Linear.m) + IsoWidth.Value(Linear.m)
            Dim Has_YBearing_Support_Bearingline As Boolean = False
            ' The variable YBearingParts holds the XBearingParts list of HitBearingBase, and
            ' XBearingParts holds the YBearingParts list of HitBearingCase3; the loops below use
            ' the variables as named.
            Dim YBearingParts As Project.BearingPartList = CType(Pos.Bearing.GetComponent(Of Project.HitBearingBase), Project.HitBearingBase).XBearingParts
            Dim XBearingParts As Project.BearingPartList = CType(Pos.Bearing.GetComponent(Of Project.HitBearingCase3), Project.HitBearingCase3).YBearingParts

            For i As Integer = 0 To XBearingParts.Count - 1
                If XBearingParts(i).Support = SupportType.Hinged Then
                    Has_YBearing_Support_Bearingline = True 'Wenn kein Lager vorhanden ist, muss die Kraglänge angepasst werden!!!!!
                    Exit For
                End If
            Next
            If Has_YBearing_Support_Bearingline = False Then Kraganteil = IsoWidth.Value(Linear.m) / 2
            If ProgramProperties.FEM_with_Offset.UseOffset Then Kraganteil = 0.0

            'x-Richtung
            Dim Slab_B = Geo.B(Linear.m)
            Dim CountLastY As Double = 0
            ' The lines are delta lines, given as start and length. The first gap starts at
            ' -Kraganteil so that the cantilever joins it. Example with Kraganteil 0.28 and parts
            ' (x0 0.5, l 2.0) and (x0 0.3, l 1.0): the lines are (-0.28, 0.78), (0.5, 2.0), (2.5,
            ' 0.3) and (2.8, 1.0), and CountLastY ends at 3.8.
            For i As Integer = 0 To YBearingParts.Count - 1
                Dim YBearingPart As Project.IBearingPart = YBearingParts(i)
                If i = 0 Then
                    LineListe.LineListX.Add(New ConstraintLine(-Kraganteil, YBearingPart.x0(Linear.m) + Kraganteil, ConstraintLine.ValueType.delta))
                Else
                    LineListe.LineListX.Add(New ConstraintLine(CountLastY, YBearingPart.x0(Linear.m), ConstraintLine.ValueType.delta))
                End If
                CountLastY = CountLastY + YBearingPart.x0(Linear.m)
                LineListe.LineListX.Add(New ConstraintLine(CountLastY, YBearingPart.l(Linear.m), ConstraintLine.ValueType.delta))
                CountLastY = CountLastY + YBearingPart.l(Linear.m)
            Next
            ' A closing absolute line to B is added only when the parts stop short of it; in the
            ' example, with B 4.5, that line runs from 3.8 to 4.5.
            If CountLastY < Geo.B(Linear.m) Then
                LineListe.LineListX.Add(New ConstraintLine(CountLastY, Geo.B(Linear.m), ConstraintLine.ValueType.absolute))
            End If

            'X-Lager
            Has_YBearing_Support_Bearingline = False
            For i As Integer = 0 To YBearingParts.Count - 1
                If YBearingParts(i).Support = SupportType.Hinged Then
                    Has_YBearing_Support_Bearingline = True 'Wenn kein Lager vorhanden ist, muss die Kraglänge angepasst werden!!!!!
                    Exit For
                End If
            Next
            ' The y cantilever uses ty and is decided by the hinged check on the other list.
            Kraganteil = Geo.ty(Linear.m) + IsoWidth.Value(Linear.m)
            If Has_YBearing_Support_Bearingline = False Then Kraganteil = IsoWidth.Value(Linear.m) / 2
            If ProgramProperties.FEM_with_Offset.UseOffset Then Kraganteil = 0.0

            'y-Richtung
            Dim Slab_L = Geo.L(Linear.m) + Kraganteil
            CountLastY = 0
            For i As Integer = 0 To XBearingParts.Count - 1
                Dim YBearingPart As Project.IBearingPart = XBearingParts(i)
                LineListe.LineListY.Add(New ConstraintLine(CountLastY, YBearingPart.x0(Linear.m), ConstraintLine.ValueType.delta))
                CountLastY = CountLastY + YBearingPart.x0(Linear.m)
                LineListe.LineListY.Add(New ConstraintLine(CountLastY, YBearingPart.l(Linear.m), ConstraintLine.ValueType.delta))
                CountLastY = CountLastY + YBearingPart.l(Linear.m)
            Next
            If CountLastY < Slab_L Then
                LineListe.LineListY.Add(New ConstraintLine(CountLastY, Slab_L, ConstraintLine.ValueType.absolute))
            End If
        End If
        ' Both line lists must be complete at this point, because the slab is created from them.
        FemModeling.SetNewRectangleSlab()
    End Sub

    Public Overrides Sub BearGen()
        Dim Bx As Double = FemModeling.LineList.LineListY(FemModeling.LineList.LineListY.Count - 1).xE
        Dim bearing As Project.HitBearingCase4 = Me.Pos.Bearing.GetComponent(Of Project.HitBearingCase4)()
        ' This shared list also receives CombiGen's rules. Bearings are appended in creation
        ' order, and later code addresses them by index.
        Dim FemBearings_List As FemBearingList = FemBearingList.GetInstance()
        Dim Geo As Project.Case4SlabGeometrie = Me.Pos.Geometry.GetComponent(Of Project.Case4SlabGeometrie)()
        Dim HitBearing As FemBearing = Nothing
        'Gesamtsystem
        If bearing.Piece = Project.BearingPieceType.OnePiece Then
            HitBearing = New FemBearing()
            Dim vonx As Double
            Dim bisx As Double
            Dim LastX As Double = 0.0
            Dim Knot As FiniteElemente.KnotenType
            ' When unsupported, HitBearing is created but never added, so no edge bearing exists.
            If bearing.OnePieceSupport <> SupportType.Unsupported Then
                FemBearings_List.Bearing.Add(HitBearing)
                If bearing.OnePieceSupport = SupportType.Hinged Then
                    HitBearing.TYP = FemBearing.eTypeLager.Kipplager_in_x_Richtung
                    HitBearing.PresageChange_MX = True
                    ' With the offset model, a hinged edge gets an moment offset of ty plus the
                    ' insulation width, unless a manual offset replaces it.
                    If ProgramProperties.FEM_with_Offset.UseOffset Then
                        Dim offset As Double = Geo.ty(Linear.m) + IsoWidth.Value(Linear.m)
                        If ProgramProperties.FEM_with_Offset.UseManualOffset Then
                            offset = ProgramProperties.FEM_with_Offset.ManualOffset.Value(Linear.m)
                        End If
                        HitBearing.OffSet_MX = offset
                    End If
                Else
                    HitBearing.TYP = FemBearing.eTypeLager.Einspannlager_in_x_Richtung
                End If
                ' The range is widened by DistanceTolerance on both sides so nodes lying
                ' exactly on the ends are caught. The end adds tx plus the insulation width,
                ' or half the insulation width for a middle support; with the offset model it
                ' is the slab end of NetGen, B minus the notch.
                vonx = LastX - DistanceTolerance
                Dim vertical_slab_end_x = Geo.B(Linear.m) + Geo.tx(Linear.m) + IsoWidth.Value(Linear.m) - bearing.NotchEnd(Linear.m)
                If bearing.OnePieceSupport = SupportType.Fixed Then
                    vertical_slab_end_x = Geo.B(Linear.m) + IsoWidth.Value(Linear.m) / 2 - bearing.NotchEnd(Linear.m)
                End If
                If ProgramProperties.FEM_with_Offset.UseOffset Then vertical_slab_end_x = Geo.B(Linear.m) - bearing.NotchEnd(Linear.m)
                bisx = LastX + vertical_slab_end_x + DistanceTolerance
                ' Node nKy * n ends column n, so this loop walks the column-end nodes in x order.
                ' It skips nodes before vonx and stops at the first node beyond bisx, which
                ' requires X to grow with n.
                For n As Integer = 1 To Me.FEM.nKx
                    Knot = Me.FEM.Knoten(Me.FEM.nKy * n)
                    If Not Knot.X < vonx Then
                        If Knot.X > bisx Then
                            Exit For
                        End If
                        ' Index 0 assumes the list held no bearings before this one was added.
                        FemBearings_List.Bearing(0).Add(Me.FEM.nKy * n)
                    End If
                Next
            End If

            'Lager2
            HitBearing = New FemBearing()

            Dim vony As Double
            Dim bisy As Double
            Dim LastY As Double = 0.0
            ' The y bearing starts after the start notch, mirroring NetGen's y lines.
            LastY = LastY + bearing.NotchStart(Linear.m)
            If bearing.OnePieceSupport <> SupportType.Unsupported Then
                FemBearings_List.Bearing.Add(HitBearing)
                If bearing.OnePieceSupport = SupportType.Hinged Then
                    HitBearing.TYP = FemBearing.eTypeLager.Kipplager_in_y_Richtung
                    HitBearing.PresageChange_MY = True

                    If ProgramProperties.FEM_with_Offset.UseOffset Then
                        Dim offset As Double = Geo.tx(Linear.m) + IsoWidth.Value(Linear.m)
                        If ProgramProperties.FEM_with_Offset.UseManualOffset Then
                            offset = ProgramProperties.FEM_with_Offset.ManualOffset.Value(Linear.m)
                        End If

                        HitBearing.OffSet_MY = offset
                    End If
                Else
                    HitBearing.TYP = FemBearing.eTypeLager.Einspannlager_in_y_Richtung
                End If
                ' Example with L 4.0, ty 0.2, insulation 0.08, NotchStart 0.3 and a hinged
                ' support: the range is 0.3 - tol to 0.3 + 3.98 + tol, that is, up to 4.28 + tol.
                vony = LastY - DistanceTolerance
                Dim lSlabHorizontalEnd = Geo.L(Linear.m) + Geo.ty(Linear.m) + IsoWidth.Value(Linear.m) - bearing.NotchStart(Linear.m)
                If bearing.OnePieceSupport = SupportType.Fixed Then
                    lSlabHorizontalEnd = Geo.L(Linear.m) + IsoWidth.Value(Linear.m) / 2 - bearing.NotchStart(Linear.m)
                End If
                bisy = LastY + lSlabHorizontalEnd + DistanceTolerance
                ' Nodes 1 to nKy form the first column, so this collects bearing nodes along the y
                ' edge.
                For n As Integer = 1 To Me.FEM.nKy
                    Knot = Me.FEM.Knoten(n)
                    If Not Knot.Y < vony Then
                        If Knot.Y > bisy Then
                            Exit For
                        End If
                        ' Index 1 holds only if the x bearing above was added as index 0.
                        FemBearings_List.Bearing(1).Add(n)
                    End If
                Next
            End If
        Else
            Dim XBearingParts As Project.BearingPartList = Me.Pos.Bearing.GetComponent(Of Project.HitBearingBase)().XBearingParts
            'x-Richtung
            Dim vonx As Double
            Dim bisx As Double
            ' LastX serves as the tolerance that widens each part's range on both sides, not as a
            ' position.
            Dim LastX As Double = DistanceTolerance
            Dim Last_Bearing_Number As Double = 0.0
            ' Bearing_Descriptor starts at -1 so that the first added bearing gets index 0; it
            ' counts only supported parts and continues through the y parts below.
            Dim Bearing_Descriptor As Integer = -1
            For i As Integer = 0 To XBearingParts.Count - 1
                Dim XBearingPart = XBearingParts(i)
                ' Last_Bearing_Number advances over every part, supported or not. Example with
                ' parts (0.5, 2.0, hinged), (0.3, 1.0, unsupported) and (0.2, 0.5, fixed): ranges
                ' 0.5 to 2.5 and 4.0 to 4.5, each widened by the tolerance, become indices 0 and
                ' 1.
                Last_Bearing_Number += XBearingPart.x0(Linear.m)
                If Not XBearingPart.Support = SupportType.Unsupported Then
                    Bearing_Descriptor += 1
                    HitBearing = New FemBearing()
                    FemBearings_List.Bearing.Add(HitBearing)
                    If XBearingPart.Support = SupportType.Hinged Then
                        FemBearings_List.Bearing(Bearing_Descriptor).TYP = FemBearing.eTypeLager.Kipplager_in_x_Richtung
                        FemBearings_List.Bearing(Bearing_Descriptor).PresageChange_MX = True

                        If ProgramProperties.FEM_with_Offset.UseOffset Then
                            Dim offset As Double = Geo.ty(Linear.m) + IsoWidth.Value(Linear.m)
                            If ProgramProperties.FEM_with_Offset.UseManualOffset Then
                                offset = ProgramProperties.FEM_with_Offset.ManualOffset.Value(Linear.m)
                            End If
                            HitBearing.OffSet_MX = offset
                        End If
                    Else
                        FemBearings_List.Bearing(Bearing_Descriptor).TYP = FemBearing.eTypeLager.Einspannlager_in_x_Richtung
                    End If
                    vonx = Last_Bearing_Number - LastX
                    bisx = Last_Bearing_Number + XBearingPart.l(Linear.m) + LastX
                    For n As Integer = 1 To Me.FEM.nKx
                        Dim Knot = Me.FEM.Knoten(Me.FEM.nKy * n)
                        If Not Knot.X < vonx Then
                            If Knot.X > bisx Then
                                Exit For
                            End If
                            FemBearings_List.Bearing(Bearing_Descriptor).Add(Me.FEM.nKy * n)
                        End If
                    Next
                End If
                Last_Bearing_Number += XBearingPart.l(Linear.m)
            Next
            'y-Richtung
            Dim vony As Double
            Dim bisy As Double
            Dim YBearingParts As Project.BearingPartList = Me.Pos.Bearing.GetComponentObject(Of Project.HitBearingCase4)().YBearingParts
            ' Positions restart at 0 for the y parts, while the bearing indices keep counting
            ' after the x bearings.
            Last_Bearing_Number = 0.0

            For i As Integer = 0 To YBearingParts.Count - 1
                Dim YBearingPart As Project.IBearingPart = YBearingParts(i)
                Last_Bearing_Number += YBearingPart.x0(Linear.m)
                If Not YBearingPart.Support = SupportType.Unsupported Then
                    Bearing_Descriptor += 1
                    HitBearing = New FemBearing
                    FemBearings_List.Bearing.Add(HitBearing)
                    If YBearingPart.Support = SupportType.Hinged Then
                        FemBearings_List.Bearing(Bearing_Descriptor).TYP = FemBearing.eTypeLager.Kipplager_in_y_Richtung
                        HitBearing.PresageChange_MY = True
                        If ProgramProperties.FEM_with_Offset.UseOffset Then
                            Dim offset As Double = Geo.tx(Linear.m) + IsoWidth.Value(Linear.m)
                            If ProgramProperties.FEM_with_Offset.UseManualOffset Then
                                offset = ProgramProperties.FEM_with_Offset.ManualOffset.Value(Linear.m)
                            End If
                            HitBearing.OffSet_MY = offset
                        End If
                    Else
                        FemBearings_List.Bearing(Bearing_Descriptor).TYP = FemBearing.eTypeLager.Einspannlager_in_y_Richtung
                    End If
                    vony = Last_Bearing_Number - LastX
                    bisy = Last_Bearing_Number + YBearingPart.l(Linear.m) + LastX
                    For n As Integer = 1 To Me.FEM.nKy
                        Dim Knot = Me.FEM.Knoten(n)
                        If Not Knot.Y < vony Then
                            If Knot.Y > bisy Then
                                Exit For
                            End If
                            FemBearings_List.Bearing(Bearing_Descriptor).Add(n)
                        End If
                    Next
                End If
                Last_Bearing_Number += YBearingPart.l(Linear.m)
            Next
        End If


        ' The corner support is added last, at node nK - nKy + 1, the first node of the last
        ' column.
        If bearing.CornerPointSupport Then
            HitBearing = New FemBearing()
            FemBearings_List.Bearing.Add(HitBearing)
            HitBearing.TYP = FemBearing.eTypeLager.Eckpunktlager
            HitBearing.Add(Me.FEM.nK - Me.FEM.nKy + 1)
        End If
    End Sub


    Public Overrides Sub LoadGen()
        ' Overwrites the Loads field on every call.
        Loads = Me.Pos.Loads.GetComponent(Of Project.LoadsCase4To6)()
        Dim Geo As Project.hHitGeometry = Me.Pos.Geometry.GetComponent(Of Project.hHitGeometry)()

        ' The self weight is h times 25.0, written back into the loads object; for example, h of
        ' 0.2 m gives 5.0 kN/m².
        If (Loads.gSlabAuto) Then
            Loads.gSlab(Distributedload.kN_m2) = Geo.h(Linear.m) * 25.0
        End If

    End Sub

    Public Overrides Sub CombiGen()
        Dim loadC As ILoadCombination
        Dim FemBearings_List As FemBearingList = FemBearingList.GetInstance()

        ' Only load case 1 enters this combination, unfactored, under the label L1.
        loadC = New LoadCombination
        loadC.SubLoadCaseTerms.Add(loadC.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1.0))
        Dim LK As SellaVia.Calculation.LoadCombination = New SellaVia.Calculation.LoadCombination()
        LK = New SellaVia.Calculation.LoadCombinationObjectTree("L1", loadC)
        FemBearings_List.CombinationRules.Add(LK)

    End Sub
#End Region


End Class
