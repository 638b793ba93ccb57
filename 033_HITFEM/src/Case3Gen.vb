' Builds the finite-element input for a rectangular slab. NetGen lays out x and y constraint lines
' on FemModeling.LineList from the slab geometry and the bearing description. BearGen turns the
' bearing positions into FemBearing objects on mesh nodes, and LoadGen fills in the slab
' self-weight. BearGen reads the first constraint lines and indexes FEM.Knoten through nKx, nKy
' and nK, so NetGen and mesh creation must run first. One-piece and multi-part bearings take
' separate branches in both NetGen and BearGen.
Imports SellaVia.FEM
Imports SellaVia.Measurement
Imports SellaVia.Measurement.Linear
Imports HIT.Contract
Imports HIT.Project

''' <summary>
''' Must be subclassed. The three generation steps override FemGeneration, and Loads and the two
''' node fields are protected for use by derived classes.
''' </summary>
Public MustInherit Class Case3Gen

    Inherits FemGeneration

    ''' <summary>
    ''' Assigned only in LoadGen, so it is Nothing until LoadGen has run.
    ''' </summary>
    Protected Loads As HIT.Project.LoadsCase2To3

    ''' <summary>
    ''' Node number of the left support found by BearGen. 0 means "not found yet", and the
    ''' multi-part branch relies on that to keep only the first match.
    ''' </summary>
    Protected FEFirstNodeBearingLeft As Integer = 0
    Protected FEFirstNodeBearingRight As Integer = 0

    Sub New(ByVal serviceContainer As System.IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    ''' <summary>
    ''' Fills LineListX and LineListY in ascending order. Each ConstraintLine starts where the
    ''' previous one ended; delta entries give a length and absolute entries give an end coordinate.
    ''' </summary>
    Public Overrides Sub NetGen()

        MyBase.NetGen()

        Dim LineList = FemModeling.LineList
        Clear()

        Dim Bearing = CType(Pos.Bearing.GetComponent(Of HitBearingBase), HitBearingBase)

        Dim Geom = CType(Pos.Geometry.GetComponent(Of Case3SlabGeometrie), Case3SlabGeometrie)

        If Bearing.Piece = BearingPieceType.OnePiece Then

            Dim ys, ye As Double

            'x
            If Bearing.NotchStart(mm) + Bearing.NotchEnd(mm) < 0.1 Then 'Keine Kerbe
                ' Notch depths summing to less than 0.1 mm count as no notch, so a single x line
                ' is used. For example, B = 2.00 m and IsoWidth = 0.08 m without offset gives a
                ' line from 0 to 2.08.
                Dim IsoBreite As Double = Geom.B(m)
                If Not ProgramProperties.FEM_with_Offset.UseOffset Then IsoBreite += Me.IsoWidth.Value(m)
                LineList.LineListX.Add(New ConstraintLine(0, IsoBreite, ConstraintLine.ValueType.absolute))
            Else
                Dim IsoBreite As Double = Geom.tx(m) + IsoWidth.Value(m)

                ' With a notch, the mesh overhangs each slab side by half of IsoWidth, or by
                ' nothing when the FEM offset option is on.
                IsoBreite = IsoWidth.Value(m) / 2
                If ProgramProperties.FEM_with_Offset.UseOffset Then IsoBreite = 0

                Dim BreiteBeweh As Double = Geom.B(m) + 2 * IsoBreite

                Dim xPos As Double = 0
                ' Worked example: B = 2.0, NotchStart = 0.3, NotchEnd = 0.2, IsoBreite = 0.04
                ' gives -0.04 plus 0.34 (ending at 0.3), then 0.3 plus 1.5 (ending at 1.8), then
                ' an absolute fill from 1.8 to 2.04.
                LineList.LineListX.Add(New ConstraintLine(0 - IsoBreite, Bearing.NotchStart(m) + IsoBreite, ConstraintLine.ValueType.delta))
                xPos += Bearing.NotchStart(m)

                LineList.LineListX.Add(New ConstraintLine(xPos, Geom.B(m) - Bearing.NotchStart(m) - Bearing.NotchEnd(m), ConstraintLine.ValueType.delta))
                xPos += Geom.B(m) - Bearing.NotchStart(m) - Bearing.NotchEnd(m)
                ' The closing fill runs to B + IsoBreite and is only added when the supported part
                ' stops short of it, which avoids a zero or negative segment.
                If xPos < BreiteBeweh - IsoBreite Then
                    LineList.LineListX.Add(New ConstraintLine(xPos, BreiteBeweh - IsoBreite, ConstraintLine.ValueType.absolute))
                End If

            End If

            'y
            ys = Geom.Lk(m) + 0.2
            ' The first y segment ends 0.2 m beyond Lk. BearGen looks up the one-piece
            ' point-support node at exactly this y coordinate.
            LineList.LineListY.Add(New ConstraintLine(0, ys, ConstraintLine.ValueType.absolute))

            ye = Geom.L(m)
            ' Example: L = 5.0, ty = 0.2, IsoWidth = 0.08 without offset gives ye = 5.28. With
            ' Fixed support the next block overrides this to 5.04 (L + IsoWidth/2), or to L itself
            ' with offset.
            If Not ProgramProperties.FEM_with_Offset.UseOffset Then ye += Geom.ty(m) + IsoWidth.Value(m)

            ' Geändert für Tiefträger ohne Kragplatten
            If Bearing.OnePieceSupport = SupportType.Fixed Then
                ye = Geom.L(m)

                If Not ProgramProperties.FEM_with_Offset.UseOffset Then ye = Geom.L(m) + IsoWidth.Value(m) / 2
            End If

            ' The second y line spans from ys to ye, so ye must exceed ys for a positive segment.
            LineList.LineListY.Add(New ConstraintLine(ys, ye, ConstraintLine.ValueType.absolute))

        Else 'mehrteilige Auflagerung

            'x-Richtung
            Dim IsoBreite As Double = Geom.tx(m) + IsoWidth.Value(m)

            ' The x overhang depends on the Y parts. If any Y part is hinged, the overhang is tx +
            ' IsoWidth; otherwise it is IsoWidth/2, and it is 0 with offset. The y direction
            ' mirrors this using the X parts.
            Dim HasPartBearingSupport As Boolean = False
            Dim XParts = CType(Pos.Bearing.GetComponent(Of HitBearingBase), HitBearingBase).XBearingParts
            Dim YParts = CType(Pos.Bearing.GetComponent(Of HitBearingCase3), HitBearingCase3).YBearingParts
            For i As Integer = 0 To YParts.Count - 1
                If YParts(i).Support = SupportType.Hinged Then
                    HasPartBearingSupport = True
                    Exit For
                End If
            Next
            If HasPartBearingSupport = False Then
                IsoBreite = IsoWidth.Value(m) / 2
            End If

            If ProgramProperties.FEM_with_Offset.UseOffset Then IsoBreite = 0
            Dim BreiteBeweh As Double = Geom.B(m) + 2 * IsoBreite

            Dim x As Double = 0
            ' Each part adds a gap line of length x0, measured from the end of the previous part,
            ' and then a line of its length l. Only the first gap starts at -IsoBreite and is
            ' lengthened by IsoBreite. Example: IsoBreite = 0.04 with parts (0.5, 1.0) and (0.5,
            ' 0.5) ends at x = 2.5, then fills to B + 0.04.
            For i As Integer = 0 To XParts.Count - 1
                Dim P = XParts(i)
                If i = 0 Then
                    LineList.LineListX.Add(New ConstraintLine(0 - IsoBreite, P.x0(m) + IsoBreite, ConstraintLine.ValueType.delta))
                Else
                    LineList.LineListX.Add(New ConstraintLine(x, P.x0(m), ConstraintLine.ValueType.delta))
                End If
                x += P.x0(m)
                LineList.LineListX.Add(New ConstraintLine(x, P.l(m), ConstraintLine.ValueType.delta))
                x += P.l(m)
            Next
            If x < BreiteBeweh - IsoBreite Then
                LineList.LineListX.Add(New ConstraintLine(x, BreiteBeweh - IsoBreite, ConstraintLine.ValueType.absolute))
            End If

            'y-Richtung
            Dim IsoBreite2 As Double = Geom.ty(m) + IsoWidth.Value(m)
            Dim HasPartBearingSupport2 As Boolean = False
            For i As Integer = 0 To XParts.Count - 1
                If XParts(i).Support = SupportType.Hinged Then
                    HasPartBearingSupport2 = True
                    Exit For
                End If
            Next
            If HasPartBearingSupport2 = False Then
                IsoBreite2 = IsoWidth.Value(m) / 2
            End If
            If ProgramProperties.FEM_with_Offset.UseOffset Then IsoBreite2 = 0
            ' In y the mesh starts at 0 and only extends past L at the far end, so it has a single
            ' overhang, unlike the two-sided x direction.
            Dim BreiteBewehy As Double = Geom.L(m) + IsoBreite2

            Dim y As Double = 0
            For i As Integer = 0 To YParts.Count - 1
                Dim P = YParts(i)
                LineList.LineListY.Add(New ConstraintLine(y, P.x0(m), ConstraintLine.ValueType.delta))
                y += P.x0(m)
                LineList.LineListY.Add(New ConstraintLine(y, P.l(m), ConstraintLine.ValueType.delta))
                y += P.l(m)
            Next
            ' Without this check, parts that reach or pass L + IsoBreite2 would produce a fill
            ' line running backwards.
            If y < BreiteBewehy Then
                LineList.LineListY.Add(New ConstraintLine(y, BreiteBewehy, ConstraintLine.ValueType.absolute))
            End If
        End If

        ' Called only after both line lists are complete.
        FemModeling.SetNewRectangleSlab()

    End Sub

    ''' <summary>
    ''' Must run after NetGen and meshing. Nodes appear to be numbered in blocks of nKy per x
    ''' station: node nKy*i is the last node of block i, 1..nKy is the first block, and nK-nKy+1..nK
    ''' is the last block.
    ''' </summary>
    Public Overrides Sub BearGen()

        Dim L As Double = FemModeling.LineList.LineListY(FemModeling.LineList.LineListY.Count - 1).xE
        Dim Bearing = CType(Pos.Bearing.GetComponent(Of HitBearingBase), HitBearingBase)

        Dim BearingList = FemBearingList.GetInstance()
        Dim Geom = CType(Pos.Geometry.GetComponent(Of Case3SlabGeometrie), Case3SlabGeometrie)

        ' Reset so that repeated calls recompute both support nodes instead of keeping stale
        ' values.
        FEFirstNodeBearingLeft = 0
        FEFirstNodeBearingRight = 0

        If Bearing.Piece = BearingPieceType.OnePiece Then

            Dim F = New FemBearing
            If Bearing.NotchStart(mm) + Bearing.NotchEnd(mm) < 0.1 Then 'Keine Kerbe
                ' No notch: one bearing covering every last-of-block node. Any support type other
                ' than Hinged gets xy_einfeld here, Unsupported included.
                BearingList.Bearing.Add(F)

                If Bearing.OnePieceSupport = SupportType.Hinged Then
                    F.TYP = FemBearing.eTypeLager.x_einfeld
                    F.PresageChange_MX = True

                    If ProgramProperties.FEM_with_Offset.UseOffset Then

                        Dim offset As Double = Geom.ty(m) + Me.IsoWidth.Value(m)
                        ' The offset defaults to ty + IsoWidth in metres, and a manual offset
                        ' replaces it when enabled.
                        If ProgramProperties.FEM_with_Offset.UseManualOffset Then offset = ProgramProperties.FEM_with_Offset.ManualOffset.Value(m)

                        F.OffSet_MX = offset
                    End If

                Else
                    F.TYP = FemBearing.eTypeLager.xy_einfeld
                End If

                For i As Integer = 1 To FEM.nKx
                    F.Add(FEM.nKy * i)
                Next

            Else

                ' Node coordinates are matched against the bearing range widened on each side by
                ' DistanceTolerance, so nodes lying exactly on a boundary are kept.
                Dim IsoBreite2 As Double = DistanceTolerance

                Dim xPos As Double = 0
                xPos += Bearing.NotchStart(m)

                'No bearing if unsupported
                If Not Bearing.OnePieceSupport = SupportType.Unsupported Then
                    BearingList.Bearing.Add(F)

                    If Bearing.OnePieceSupport = SupportType.Hinged Then
                        F.TYP = FemBearing.eTypeLager.x_einfeld
                        F.PresageChange_MX = True

                        If ProgramProperties.FEM_with_Offset.UseOffset Then

                            Dim offset As Double = Geom.ty(m) + Me.IsoWidth.Value(m)
                            If ProgramProperties.FEM_with_Offset.UseManualOffset Then offset = ProgramProperties.FEM_with_Offset.ManualOffset.Value(m)

                            F.OffSet_MX = offset
                        End If


                    Else
                        F.TYP = FemBearing.eTypeLager.xy_einfeld
                    End If

                    ' Example: NotchStart = 0.3, B = 2.0, NotchEnd = 0.2 gives the range [0.3 -
                    ' tol, 1.8 + tol].
                    Dim KX0 As Double = xPos - IsoBreite2
                    Dim KX1 As Double = xPos + Geom.B(m) - Bearing.NotchStart(m) - Bearing.NotchEnd(m) + IsoBreite2
                    Dim K As FiniteElemente.KnotenType

                    For i As Integer = 1 To FEM.nKx 'Knoten von Bauteil
                        K = FEM.Knoten(FEM.nKy * i)

                        ' The early Exit For assumes that X ascends with i. Nodes before the range
                        ' are skipped, and the loop stops at the first node beyond it.
                        If K.X < KX0 Then
                            'Wait
                        ElseIf K.X > KX1 Then
                            Exit For

                        Else
                            F.Add(FEM.nKy * i)
                        End If
                    Next

                End If


            End If

            Dim LineList = FemModeling.LineList
            ' Locates the node at the mesh's left edge and y = Lk + 0.2. It is supported
            ' vertically only, and its twin at the same position in the last block gets the same
            ' support.
            Dim i0 As Integer = FEM.GetNoteNrOnXY(LineList.LineListX(0).x0, LineList.LineListY(0).xE, DistanceTolerance)
            If i0 > 0 Then
                Dim F0 As New FemBearing
                BearingList.Bearing.Add(F0)
                F0.TYP = FemBearing.eTypeLager.nur_w
                F0.Add(i0)
                FEFirstNodeBearingLeft = i0

                Dim F1 = New FemBearing
                BearingList.Bearing.Add(F1)
                F1.TYP = FemBearing.eTypeLager.nur_w
                ' Example: nK = 200, nKy = 10, i0 = 4 gives the right node 194.
                FEFirstNodeBearingRight = FEM.nK - FEM.nKy + i0
                F1.Add(FEFirstNodeBearingRight)
            Else
                ' Without this node the one-piece point supports cannot be placed, so generation
                ' stops with an exception.
                Throw New Exception("Auflagerknoten für Einzelstütze nicht gefunden!")
            End If

        Else

            'x

            Dim BearingP = CType(Pos.Bearing.GetComponent(Of HitBearingBase), HitBearingBase).XBearingParts

            Dim IsoBreite2 As Double = DistanceTolerance

            Dim xPos As Double = 0
            ' xPos tracks the start of each part: gaps x0 accumulate first, and each part's length
            ' l is added after it, matching the line layout in NetGen.
            For i As Integer = 0 To BearingP.Count - 1

                Dim B = BearingP(i)
                xPos += B.x0(m)

                ' Unsupported parts add no bearing but still advance xPos.
                If Not B.Support = SupportType.Unsupported Then


                    Dim F = New FemBearing
                    BearingList.Bearing.Add(F)

                    If B.Support = SupportType.Hinged Then
                        F.TYP = FemBearing.eTypeLager.x_einfeld
                        F.PresageChange_MX = True
                        If ProgramProperties.FEM_with_Offset.UseOffset Then

                            Dim offset As Double = Geom.ty(m) + Me.IsoWidth.Value(m)
                            If ProgramProperties.FEM_with_Offset.UseManualOffset Then offset = ProgramProperties.FEM_with_Offset.ManualOffset.Value(m)

                            F.OffSet_MX = offset
                        End If
                    Else
                        F.TYP = FemBearing.eTypeLager.xy_einfeld
                    End If


                    Dim KX0 As Double = xPos - IsoBreite2
                    Dim KX1 As Double = xPos + B.l(m) + IsoBreite2
                    Dim K As FiniteElemente.KnotenType

                    For j As Integer = 1 To FEM.nKx  'Knoten von Bauteil
                        K = FEM.Knoten(FEM.nKy * j)

                        If K.X < KX0 Then
                            'Wait
                        ElseIf K.X > KX1 Then
                            Exit For

                        Else 'In den Bereich der Bewehrung fällt
                            F.Add(FEM.nKy * j)
                        End If
                    Next

                End If

                xPos += B.l(m)

            Next

            'y
            Dim BearingP2 = CType(Pos.Bearing.GetComponent(Of HitBearingCase3), HitBearingCase3).YBearingParts

            Dim pos2 As Double = 0
            ' Y parts along the first node block. Hinged parts use y_einfeld with an offset of tx
            ' + IsoWidth; any other support type is restrained with xy_zwängung.
            For i As Integer = 0 To BearingP2.Count - 1

                Dim B = BearingP2(i)
                pos2 += B.x0(m)

                If Not B.Support = SupportType.Unsupported Then


                    Dim F = New FemBearing
                    BearingList.Bearing.Add(F)

                    If B.Support = SupportType.Hinged Then
                        F.TYP = FemBearing.eTypeLager.y_einfeld
                        F.PresageChange_MY = True
                        If ProgramProperties.FEM_with_Offset.UseOffset Then

                            Dim offset As Double = Geom.tx(m) + Me.IsoWidth.Value(m)
                            If ProgramProperties.FEM_with_Offset.UseManualOffset Then offset = ProgramProperties.FEM_with_Offset.ManualOffset.Value(m)

                            F.OffSet_MY = offset
                        End If
                    Else
                        F.TYP = FemBearing.eTypeLager.xy_zwängung
                    End If


                    Dim KY0 As Double = pos2 - IsoBreite2
                    Dim KY1 As Double = pos2 + B.l(m) + IsoBreite2
                    Dim K As FiniteElemente.KnotenType

                    For j As Integer = 1 To FEM.nKy  'Knoten von Bauteil

                        ' Node j is the j-th node of the first block. The early exit assumes that
                        ' Y ascends with j.
                        K = FEM.Knoten(j)

                        If K.Y < KY0 Then
                            'Wait
                        ElseIf K.Y > KY1 Then
                            Exit For

                        Else 'In den Bereich der Bewehrung fällt
                            F.Add(j)
                        End If
                    Next

                    ' Only the first supported Y part sets the left node, because later parts see
                    ' a non-zero value.
                    If Me.FEFirstNodeBearingLeft = 0 Then FEFirstNodeBearingLeft = F.KnotenNr(1)

                End If

                pos2 += B.l(m)
            Next

            'y1

            pos2 = 0
            ' Repeats the Y parts on the last node block at the opposite slab edge, starting again
            ' from position 0.
            For i As Integer = 0 To BearingP2.Count - 1

                Dim B = BearingP2(i)
                pos2 += B.x0(m)

                If Not B.Support = SupportType.Unsupported Then


                    Dim F = New FemBearing
                    BearingList.Bearing.Add(F)

                    If B.Support = SupportType.Hinged Then

                        F.TYP = FemBearing.eTypeLager.y_einfeld
                        If ProgramProperties.FEM_with_Offset.UseOffset Then

                            Dim offset As Double = Geom.tx(m) + Me.IsoWidth.Value(m)
                            If ProgramProperties.FEM_with_Offset.UseManualOffset Then offset = ProgramProperties.FEM_with_Offset.ManualOffset.Value(m)

                            F.OffSet_MY = offset
                        End If
                    Else
                        F.TYP = FemBearing.eTypeLager.xy_zwängung
                    End If


                    Dim KY0 As Double = pos2 - IsoBreite2
                    Dim KY1 As Double = pos2 + B.l(m) + IsoBreite2
                    Dim K As FiniteElemente.KnotenType

                    For j As Integer = 1 To FEM.nKy  'Knoten von Bauteil
                        ' nK - nKy + j maps index j into the last block. For example, nK = 200 and
                        ' nKy = 10 give nodes 191..200.
                        K = FEM.Knoten(FEM.nK - FEM.nKy + j)

                        If K.Y < KY0 Then
                            'Wait
                        ElseIf K.Y > KY1 Then
                            Exit For

                        Else 'In den Bereich der Bewehrung fällt
                            F.Add(FEM.nK - FEM.nKy + j)
                        End If
                    Next

                    ' The right node is the first node of the first supported Y part on the last
                    ' block, mirroring the left edge.
                    If Me.FEFirstNodeBearingRight = 0 Then FEFirstNodeBearingRight = F.KnotenNr(1)

                End If

                pos2 += B.l(m)
            Next

        End If

    End Sub


    Public Overrides Sub LoadGen()

        ' Also stores the loads object in the Loads field for derived classes.
        Loads = CType(Pos.Loads.GetComponent(Of LoadsCase2To3), LoadsCase2To3)
        Dim Geom = CType(Pos.Geometry.GetComponent(Of hHitGeometry), hHitGeometry)
        ' When automatic slab weight is enabled, it is thickness in metres times 25, in kN/m². For
        ' example, h = 0.25 m gives 6.25 kN/m². A manually entered value is kept otherwise.
        If Loads.gSlabAuto Then Loads.gSlab(Distributedload.kN_m2) = Geom.h(m) * 25

    End Sub

End Class
