' Builds the finite-element description of a slab carried by an X bearing line and a Y bearing
' line, from the slab geometry and its bearing layout. NetGen turns slab dimensions and bearing
' parts into X and Y constraint lines for the mesh. BearGen then reads the generated nodes and
' groups them into line bearings and optional point supports. LoadGen sets the slab self-weight,
' and CombiGen registers a single load combination. BearGen repeats NetGen's offset arithmetic and
' reads the mesh it produced, so it must run afterwards and the two must be changed together.
Imports FentaVan.Calculation
Imports SellaVia.FEM
Imports SellaVia.Measurement
Imports HIT.Contract
Imports HIT.Project
Imports Length = SellaVia.Measurement.Linear

''' <summary>
''' Abstract base that overrides the four generation steps of FemGeneration for this slab layout.
''' </summary>
Public MustInherit Class Case5Gen
    Inherits FemGeneration

#Region " Variables "

#End Region

#Region " Properties "

    ''' <summary>
    ''' Filled by LoadGen and Nothing before it runs, so code in derived classes that reads it has
    ''' to run later.
    ''' </summary>
    Protected Loads As LoadsCase4To6
#End Region

#Region " Constructor / destructor "

    ''' <summary>
    ''' Only forwards the service provider to FemGeneration.
    ''' </summary>
    Public Sub New(ByVal serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
        '   Do nothing
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' The base NetGen runs first. The X and Y line lists are then filled from the slab size and
    ''' the bearing layout, and SetNewLSlab is called once both lists are complete. Lengths are read
    ''' in metres.
    ''' </summary>
    Public Overrides Sub NetGen()
        MyBase.NetGen()
        Dim MyLineList As ConstraintLineList = FemModeling.LineList
        Me.Clear()

        Dim Bear As HitBearingBase = Pos.Bearing.GetComponent(Of HitBearingBase)
        Dim Slab As HIT.Project.Case5SlabGeometrie = Pos.Geometry.GetComponent(Of HIT.Project.Case5SlabGeometrie)
        ' A one-piece bearing gets a fixed line layout; otherwise the layout follows the
        ' individual bearing parts.
        If Bear.Piece = BearingPieceType.OnePiece Then
            ' The offset widens the slab by the edge distance plus the insulation width. A fixed
            ' support uses half the insulation width instead, and UseOffset drops the offset
            ' entirely.
            Dim newOffsetx As Double = Slab.tx(Length.m) + IsoWidth.Value(Length.m)
            Dim newOffsety As Double = Slab.ty(Length.m) + IsoWidth.Value(Length.m)
            If Bear.OnePieceSupport = SupportType.Fixed Then
                newOffsetx = IsoWidth.Value(Length.m) / 2
                newOffsety = newOffsetx
            End If

            If ProgramProperties.FEM_with_Offset.UseOffset Then
                newOffsetx = 0
                newOffsety = 0
            End If
            ' Example: B = 5, tx = 0.2, IsoWidth = 0.08, hinged gives an offset of 0.28 and newB =
            ' 5 + 0.28 − 0.08 = 5.2. With UseOffset the override keeps the plain B and L, not B −
            ' IsoWidth.
            Dim newB As Double = Slab.B(Length.m) + newOffsetx - IsoWidth.Value(Length.m)
            Dim newL As Double = Slab.L(Length.m) + newOffsety - IsoWidth.Value(Length.m)
            If ProgramProperties.FEM_with_Offset.UseOffset Then
                newB = Slab.B(Length.m)
                newL = Slab.L(Length.m)
            End If

            ' LKKy is built from Lkx and offset x and is used along X; LKKx goes with Y. With Lkx
            ' = 1.5 and the values above, LKKy = 1.78.
            Dim LKKy As Double = Slab.Lkx(Length.m) + newOffsetx
            Dim LKKx As Double = Slab.Lky(Length.m) + newOffsety

            Dim x01 As Double
            ' x01 is where the last X segment starts: 5.2 − 1.78 = 3.42 in the example.
            x01 = newB - LKKy
            'Beide Lager sind nicht an der Plattenkante
            If Bear.NotchStart(Length.mm) < 0.1 Then
                ' A start notch under 0.1 mm counts as none. It is tested in millimetres but used
                ' in metres. With x01 = 3.42 the lines are 0–2.7344, 2.7344–3.42 and 3.42–5.2,
                ' each given by absolute start and end.
                MyLineList.LineListX.Add(New ConstraintLine(0, x01 - 0.6856, ConstraintLine.ValueType.absolute)) 'Punkte ausrechnen
                MyLineList.LineListX.Add(New ConstraintLine(x01 - 0.6856, x01, ConstraintLine.ValueType.absolute))
                MyLineList.LineListX.Add(New ConstraintLine(x01, newB, ConstraintLine.ValueType.absolute))
            Else
                MyLineList.LineListX.Add(New ConstraintLine(0, Bear.NotchStart(Length.m), ConstraintLine.ValueType.absolute)) 'Punkte ausrechnen
                MyLineList.LineListX.Add(New ConstraintLine(Bear.NotchStart(Length.m), x01 - 0.6856, ConstraintLine.ValueType.absolute))
                MyLineList.LineListX.Add(New ConstraintLine(x01 - 0.6856, x01, ConstraintLine.ValueType.absolute))
                MyLineList.LineListX.Add(New ConstraintLine(x01, newB, ConstraintLine.ValueType.absolute))
            End If

            ' Same threshold for NotchEnd. A notch adds a closing segment of its length at the far
            ' Y end, so newL − NotchEnd must lie above LKKx + 0.6856 to keep the segments in
            ' order.
            If Bear.NotchEnd(Length.mm) < 0.1 Then 'Anpassen der Länge auf die Steifigkeit
                MyLineList.LineListY.Add(New ConstraintLine(0, LKKx, ConstraintLine.ValueType.absolute))
                MyLineList.LineListY.Add(New ConstraintLine(LKKx, LKKx + 0.6856, ConstraintLine.ValueType.absolute))
                MyLineList.LineListY.Add(New ConstraintLine(LKKx + 0.6856, newL, ConstraintLine.ValueType.absolute))
            Else
                MyLineList.LineListY.Add(New ConstraintLine(0, LKKx, ConstraintLine.ValueType.absolute))
                MyLineList.LineListY.Add(New ConstraintLine(LKKx, LKKx + 0.6856, ConstraintLine.ValueType.absolute))
                MyLineList.LineListY.Add(New ConstraintLine(LKKx + 0.6856, newL - Bear.NotchEnd(Length.m), ConstraintLine.ValueType.absolute))
                MyLineList.LineListY.Add(New ConstraintLine(newL - Bear.NotchEnd(Length.m), newL, ConstraintLine.ValueType.absolute))
            End If
        Else ' Nicht OnePiece
            ' The X offset is decided by the Y parts and the Y offset by the X parts. A direction
            ' keeps tx or ty plus IsoWidth only when at least one part on the other axis is
            ' hinged; otherwise it gets IsoWidth / 2.
            Dim ybearparts As BearingPartList = CType(CType(Pos.Bearing.GetComponent(Of HitBearingCase5), HitBearingCase5).YBearingParts, BearingPartList)
            Dim newOffsetx As Double = Slab.tx(Length.m) + IsoWidth.Value(Length.m)
            Dim yFound As Boolean = False
            For i As Integer = 0 To ybearparts.Count - 1
                If ybearparts(i).Support = SupportType.Hinged Then
                    yFound = True
                    Exit For
                End If
            Next
            If yFound = False Then
                newOffsetx = IsoWidth.Value(Length.m) / 2
            End If

            Dim xbearparts As BearingPartList = CType(Pos.Bearing.GetComponent(Of HitBearingBase).XBearingParts, BearingPartList)
            Dim newOffsety As Double = Slab.ty(Length.m) + IsoWidth.Value(Length.m)
            Dim xFound As Boolean = False
            For j As Integer = 0 To xbearparts.Count - 1
                If xbearparts(j).Support = SupportType.Hinged Then
                    xFound = True
                    Exit For
                End If
            Next
            If Not xFound Then
                newOffsety = IsoWidth.Value(Length.m) / 2
            End If

            ' Same UseOffset overrides as in the one-piece branch.
            If ProgramProperties.FEM_with_Offset.UseOffset Then
                newOffsetx = 0
                newOffsety = 0
            End If
            Dim newB As Double = Slab.B(Length.m) + newOffsetx - IsoWidth.Value(Length.m)
            Dim newL As Double = Slab.L(Length.m) + newOffsety - IsoWidth.Value(Length.m)

            If ProgramProperties.FEM_with_Offset.UseOffset Then
                newB = Slab.B(Length.m)
                newL = Slab.L(Length.m)
            End If

            Dim LKKy As Double = Slab.Lkx(Length.m) + newOffsetx
            Dim LKKx As Double = Slab.Lky(Length.m) + newOffsety

            Dim x01 As Double
            x01 = newB - LKKy
            Dim aktx As Double = 0
            ' Each X part adds two delta lines, its gap x0 and its length l, starting at the
            ' running position aktx; here the second value is a length, as the running sum shows.
            ' Example: parts (0.5, 1.0) and (0.3, 0.8) start lines at 0, 0.5, 1.5 and 1.8 and
            ' leave aktx at 2.6.
            For xi As Integer = 0 To xbearparts.Count - 1
                Dim part As IBearingPart = xbearparts(xi)
                MyLineList.LineListX.Add(New ConstraintLine(aktx, part.x0(Length.m), ConstraintLine.ValueType.delta))
                aktx = aktx + part.x0(Length.m)
                MyLineList.LineListX.Add(New ConstraintLine(aktx, part.l(Length.m), ConstraintLine.ValueType.delta))
                aktx = aktx + part.l(Length.m)
            Next
            ' A filler up to x01 is added only if the parts end short of it, while x01 to newB is
            ' added in every case.
            If aktx < x01 Then
                MyLineList.LineListX.Add(New ConstraintLine(aktx, x01, ConstraintLine.ValueType.absolute))
            End If
            MyLineList.LineListX.Add(New ConstraintLine(x01, newB, ConstraintLine.ValueType.absolute))

            ' The Y lines begin with one absolute line up to LKKx, and the Y parts follow from
            ' there as delta lines.
            MyLineList.LineListY.Add(New ConstraintLine(0, LKKx, ConstraintLine.ValueType.absolute))
            Dim akty As Double = LKKx
            For yi As Integer = 0 To ybearparts.Count - 1
                Dim part As IBearingPart = ybearparts(yi)
                ' aktx is reused for the Y gap. With UseOffset only the first gap grows by
                ' IsoWidth, which shifts every later Y part by the same amount; BearGen shifts its
                ' Y ranges to match.
                aktx = part.x0(Length.m)
                If (yi = 0 And ProgramProperties.FEM_with_Offset.UseOffset) Then
                    aktx = aktx + IsoWidth.Value(Length.m)
                End If
                MyLineList.LineListY.Add(New ConstraintLine(akty, aktx, ConstraintLine.ValueType.delta))
                akty = akty + aktx
                MyLineList.LineListY.Add(New ConstraintLine(akty, part.l(Length.m), ConstraintLine.ValueType.delta))
                akty = akty + part.l(Length.m)
            Next
            ' A filler up to newL is added only when the parts end short; nothing is added beyond
            ' newL.
            If akty < newL Then
                MyLineList.LineListY.Add(New ConstraintLine(akty, newL, ConstraintLine.ValueType.absolute))
            End If

        End If
        ' Called only after both line lists are complete.
        Me.FemModeling.SetNewLSlab()
    End Sub

    ''' <summary>
    ''' Reads FEM nodes and node counts, so the mesh from NetGen must exist. A line bearing is built
    ''' per X and Y bearing or part, then optional point supports. Each FemBearing goes into the
    ''' shared list only when its support is not Unsupported.
    ''' </summary>
    Public Overrides Sub BearGen()
        Dim yvalue = FemModeling.LineList.LineListY(FemModeling.LineList.LineListY.Count - 1).xE
        Dim oBear As HitBearingCase5 = Pos.Bearing.GetComponent(Of HitBearingCase5)
        Dim bears As FemBearingList = FemBearingList.GetInstance
        Dim Slab As HIT.Project.Case5SlabGeometrie = Pos.Geometry.GetComponent(Of HIT.Project.Case5SlabGeometrie)
        Dim bear As FemBearing
        If oBear.Piece = BearingPieceType.OnePiece Then
            ' Mirrors NetGen's one-piece offsets exactly; if the two drift apart, bearing ranges
            ' no longer match the mesh lines.
            Dim newOffsetx As Double = Slab.tx(Length.m) + IsoWidth.Value(Length.m)
            Dim newOffsety As Double = Slab.ty(Length.m) + IsoWidth.Value(Length.m)
            If oBear.OnePieceSupport = SupportType.Fixed Then
                newOffsetx = IsoWidth.Value(Length.m) / 2
                newOffsety = newOffsetx
            End If
            If ProgramProperties.FEM_with_Offset.UseOffset Then
                newOffsetx = 0
                newOffsety = 0
            End If
            Dim newB As Double = Slab.B(Length.m) + newOffsetx - IsoWidth.Value(Length.m)
            Dim newL As Double = Slab.L(Length.m) + newOffsety - IsoWidth.Value(Length.m)
            If ProgramProperties.FEM_with_Offset.UseOffset Then
                newB = Slab.B(Length.m)
                newL = Slab.L(Length.m)
            End If
            Dim LKKy As Double = Slab.Lkx(Length.m) + newOffsetx
            Dim LKKx As Double = Slab.Lky(Length.m) + newOffsety
            ' Loffsetx equals NetGen's x01 (3.42 in its example) and ends the X bearing; Loffsety
            ' = newL − LKKx sets the Y bearing length.
            Dim Loffsetx As Double = newB - LKKy
            Dim Loffsety As Double = newL - LKKx
            Dim Ny As Integer
            Dim node As FiniteElemente.KnotenType
            Dim LoYmin As Double
            Dim LoYmax As Double
            ' Every node range is widened by this tolerance on both sides, so nodes lying on a
            ' bearing end are still picked up despite rounding.
            Dim tolerance As Double = Me.DistanceTolerance

            Dim Lo As Double
            ' Created before the support test. When the support is Unsupported it is never added
            ' and gets no type or nodes.
            bear = New FemBearing
            'X-Lager
            Lo = 0
            ' The X bearing starts after the start notch and ends at Loffsetx.
            Lo = Lo + oBear.NotchStart(Length.m)
            If Not oBear.OnePieceSupport = SupportType.Unsupported Then
                bears.Bearing.Add(bear)
                ' Hinged gives Virt24 with an MX presage change and an offset built from ty plus
                ' IsoWidth, or the manual offset. Other supported cases get Virt4.
                If oBear.OnePieceSupport = SupportType.Hinged Then
                    bear.TYP = FemBearing.eTypeLager.Virt24
                    bear.PresageChange_MX = True
                    If ProgramProperties.FEM_with_Offset.UseOffset = True Then
                        Dim OffsetX As Double = Slab.ty(Length.m) + IsoWidth.Value(Length.m)
                        If ProgramProperties.FEM_with_Offset.UseManualOffset Then
                            OffsetX = ProgramProperties.FEM_with_Offset.ManualOffset.Value(Length.m)
                        End If
                        bear.OffSet_MX = OffsetX
                    End If
                Else
                    bear.TYP = FemBearing.eTypeLager.Virt4
                End If
                LoYmin = Lo - tolerance
                LoYmax = Loffsetx + tolerance
                ' The candidates are every nKy1-th node up to nKy1·nKx1; for nKy1 = 10 and nKx1 =
                ' 4 these are 10, 20, 30 and 40. The early Exit For relies on their X rising with
                ' Ny.
                For Ny = 1 To Me.FEM.nKx1
                    node = Me.FEM.Knoten(Me.FEM.nKy1 * Ny)
                    If node.X < LoYmin Then Continue For
                    If node.X > LoYmax Then Exit For
                    bear.Add(Me.FEM.nKy1 * Ny)
                Next
            End If

            'Y-Lager
            bear = New FemBearing
            ' The Y of node nKy1·nKx1, the last candidate of the X scan, is where the Y bearing
            ' range starts.
            Dim YSten As Double = Me.FEM.Knoten(Me.FEM.nKy1 * Me.FEM.nKx1).Y
            If Not oBear.OnePieceSupport = SupportType.Unsupported Then
                bears.Bearing.Add(bear)
                If oBear.OnePieceSupport = SupportType.Hinged Then
                    bear.TYP = FemBearing.eTypeLager.Virt34
                    bear.PresageChange_MY = True
                    If ProgramProperties.FEM_with_Offset.UseOffset = True Then
                        Dim OffsetY As Double = Slab.tx(Length.m) + IsoWidth.Value(Length.m)
                        If ProgramProperties.FEM_with_Offset.UseManualOffset Then
                            OffsetY = ProgramProperties.FEM_with_Offset.ManualOffset.Value(Length.m)
                        End If
                        bear.OffSet_MY = OffsetY
                    End If
                Else
                    bear.TYP = FemBearing.eTypeLager.Virt5
                End If
                LoYmin = YSten - tolerance
                ' The range ends at YSten + Loffsety − NotchEnd, so an end notch shortens the
                ' bearing at its far end.
                LoYmax = YSten + Loffsety - oBear.NotchEnd(Length.m) + tolerance
                ' Scans nKy − nKy1 + 1 consecutive node numbers from nKy1·nKx1; the Exit For again
                ' relies on Y growing along them.
                For Nx = Me.FEM.nKy1 * Me.FEM.nKx1 To Me.FEM.nKy1 * Me.FEM.nKx1 + Me.FEM.nKy - Me.FEM.nKy1
                    node = Me.FEM.Knoten(Nx)
                    If node.Y < LoYmin Then Continue For
                    If node.Y > LoYmax Then Exit For
                    bear.Add(Nx)
                Next
            End If
        Else
            'Nicht OnePiece
            Dim xbearparts As BearingPartList = CType(Pos.Bearing.GetComponent(Of HitBearingBase).XBearingParts, BearingPartList)
            '----------------------------------------------------------
            '-----------------X-Lager------------------------------------

            Dim Lo As Double
            Dim LoYmin, LoYmax As Double
            Dim tolerance As Double = Me.DistanceTolerance
            Dim Ny As Integer
            Dim node As FiniteElemente.KnotenType
            Dim piece As IBearingPart

            'Erzeugung X-Lager
            Lo = 0
            ' Lo tracks the X position. Each part's gap is added before its range and its length
            ' after, Unsupported parts included, so positions stay aligned with NetGen's delta
            ' lines.
            For Xi = 0 To xbearparts.Count - 1
                piece = xbearparts(Xi)
                Lo = Lo + piece.x0(Length.m)
                If Not piece.Support = SupportType.Unsupported Then
                    bear = New FemBearing
                    bears.Bearing.Add(bear)
                    If piece.Support = SupportType.Hinged Then
                        bear.TYP = FemBearing.eTypeLager.Virt24
                        bear.PresageChange_MX = True
                        If ProgramProperties.FEM_with_Offset.UseOffset = True Then
                            ' As in the one-piece case, the MX offset takes ty and the MY offset
                            ' takes tx.
                            Dim newoffsetx As Double = Slab.ty(Length.m) + IsoWidth.Value(Length.m)
                            If ProgramProperties.FEM_with_Offset.UseManualOffset Then
                                newoffsetx = ProgramProperties.FEM_with_Offset.ManualOffset.Value(Length.m)
                            End If
                            bear.OffSet_MX = newoffsetx
                        End If
                    Else
                        bear.TYP = FemBearing.eTypeLager.Virt4
                    End If

                    ' Example: a part with x0 0.3 after a first part of 0.5 + 1.0 gives Lo = 1.8.
                    ' With l = 0.8 its range is 1.8 to 2.6, widened by the tolerance.
                    LoYmin = Lo - tolerance
                    LoYmax = Lo + piece.l(Length.m) + tolerance
                    For Ny = 1 To Me.FEM.nKx1
                        node = Me.FEM.Knoten(Me.FEM.nKy1 * Ny)
                        If node.X < LoYmin Then Continue For
                        If node.X > LoYmax Then Exit For
                        bear.Add(Me.FEM.nKy1 * Ny)
                    Next
                End If
                Lo = Lo + piece.l(Length.m)
            Next

            Dim ybearparts As BearingPartList = CType(Pos.Bearing.GetComponentObject(Of HitBearingCase5)().YBearingParts, BearingPartList)

            '-----------------Y-Lager------------------------------------

            Dim YSten As Double = Me.FEM.Knoten(Me.FEM.nKy1 * Me.FEM.nKx1).Y
            Dim LoStart As Double
            Dim LoEnd As Double
            For Yi = 0 To ybearparts.Count - 1
                piece = ybearparts(Yi)
                ' YSten starts from node nKy1·nKx1 and advances by each part's gap and length,
                ' whether or not that part is supported.
                YSten = YSten + piece.x0(Length.m)
                If Not piece.Support = SupportType.Unsupported Then
                    bear = New FemBearing
                    bears.Bearing.Add(bear)
                    If piece.Support = SupportType.Hinged Then
                        bear.TYP = FemBearing.eTypeLager.Virt34
                        bear.PresageChange_MY = True
                        If ProgramProperties.FEM_with_Offset.UseOffset = True Then
                            Dim newoffsety As Double = Slab.tx(Length.m) + IsoWidth.Value(Length.m)
                            If ProgramProperties.FEM_with_Offset.UseManualOffset Then
                                newoffsety = ProgramProperties.FEM_with_Offset.ManualOffset.Value(Length.m)
                            End If
                            bear.OffSet_MY = newoffsety
                        End If
                    Else
                        bear.TYP = FemBearing.eTypeLager.Virt5
                    End If
                    LoStart = YSten - tolerance
                    LoEnd = YSten + piece.l(Length.m) + tolerance
                    ' UseOffset shifts every Y range by IsoWidth, matching the IsoWidth that
                    ' NetGen adds to the first Y gap.
                    If ProgramProperties.FEM_with_Offset.UseOffset = True Then
                        LoStart = LoStart + IsoWidth.Value(Length.m)
                        LoEnd = LoEnd + IsoWidth.Value(Length.m)
                    End If

                    For Nx = Me.FEM.nKy1 * Me.FEM.nKx1 To Me.FEM.nKy1 * Me.FEM.nKx1 + Me.FEM.nKy - Me.FEM.nKy1
                        node = Me.FEM.Knoten(Nx)
                        If node.Y < LoStart Then Continue For
                        If node.Y > LoEnd Then Exit For
                        bear.Add(Nx)
                    Next
                End If
                YSten = YSten + piece.l(Length.m)
            Next
        End If
        ' Optional point supports use fixed node numbers: 1 here, then nK − nKy + 1 and nK.
        If oBear.LeftPointSupport = True Then
            bear = New FemBearing
            bears.Bearing.Add(bear)
            bear.TYP = FemBearing.eTypeLager.PointSupport
            bear.Add(1)
        End If
        ' CornerPointSupport is read through a cast of oBear to HitBearingCase4.
        If CType(oBear, HitBearingCase4).CornerPointSupport = True Then
            bear = New FemBearing
            bears.Bearing.Add(bear)
            bear.TYP = FemBearing.eTypeLager.PointSupport
            bear.Add(Me.FEM.nK - Me.FEM.nKy + 1)
        End If
        If oBear.RightPointSupport = True Then
            bear = New FemBearing
            bears.Bearing.Add(bear)
            bear.TYP = FemBearing.eTypeLager.PointSupport
            bear.Add(Me.FEM.nK)
        End If
    End Sub

    ''' <summary>
    ''' Stores the load component in Loads. When gSlabAuto is set the slab load is overwritten from
    ''' the slab thickness; otherwise the entered value stays.
    ''' </summary>
    Public Overrides Sub LoadGen()
        Loads = Pos.Loads.GetComponent(Of LoadsCase4To6)
        Dim Geo As HIT.Project.hHitGeometry = Pos.Geometry.GetComponent(Of HIT.Project.hHitGeometry)
        If Loads.gSlabAuto = True Then
            ' Thickness in metres times 25 gives kN/m², so h = 0.2 m gives 5.
            Loads.gSlab(Distributedload.kN_m2) = Geo.h(Length.m) * 25
        End If

    End Sub

    ''' <summary>
    ''' Registers one combination named "L1" that takes load case 1 with factor 1.0.
    ''' </summary>
    Public Overrides Sub CombiGen()

        Dim NewLoadCombination As ILoadCombination = New LoadCombination
        NewLoadCombination.SubLoadCaseTerms.Add(NewLoadCombination.CreateNewLoadCaseTerm(1, ELoadCaseType.Anything, 1.0#))

        Dim newFemCombo As SellaVia.Calculation.LoadCombination = New SellaVia.Calculation.LoadCombination
        newFemCombo = New SellaVia.Calculation.LoadCombinationObjectTree("L1", NewLoadCombination)

        Dim bear As FemBearingList = FemBearingList.GetInstance
        ' Appended on each call; existing rules in the shared list are left in place.
        bear.CombinationRules.Add(newFemCombo)

    End Sub

#Region "Helpmethods"

#End Region

#Region " Event handling "

#End Region

#End Region

End Class
