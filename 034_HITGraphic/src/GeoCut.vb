' Draws a 2D cross-section through one slab position, in either the x or the y direction, inside a
' viewport. It builds the slab polygon, a wall or a height-offset graphic at each end, optional
' pillars, a nose polygon, hit-element graphics (or dummy rectangles where no graphic is found),
' dimension lines, a load list and a caption. The constructor fixes the start point and subscribes
' to the calculation events. Init reads the geometry components, and CreateNewGraphic then builds
' the children once and places them through ModifyGraphic, ModifyElements and ModifyLines. Modify,
' MoveTo and the calculation events re-run parts of that layout. Most placement steps read slab
' corner points, so the slab must be laid out before walls, offsets, pillars, hit elements and
' dimension lines.
Imports FentaVan.Extensions
Imports SellaVia.ViewGraphic
Imports SellaVia.Measurement
Imports HIT.Data.Graphic
Imports HIT.Data.Graphic.Sc.Services
Imports HIT.Project
Imports System.Drawing
Imports HIT.Project.Contracts.Services
Imports HIT.Contract
Imports System.ComponentModel
Imports Hardcodet.Util.Dependencies
Imports Hardcodet.Util.Dependencies.Attributes
Imports HIT.Number

<Serializable()>
Public Class GeoCut
    Inherits vp_PartPicture
    Implements IHITGraphic

    ''' <summary>
    ''' Both services are resolved in the constructor. Cleared and Calculated events from
    ''' calculation re-run the slab and hit-element layout. hitSelection supplies the laying
    ''' sections searched by getSection.
    ''' </summary>
    Private calculation As ICalculation
    Private hitSelection As IHitSelection

    ''' <summary>
    ''' Set by Init. Every layout method reads it, so Init must run before any Modify, MoveTo or
    ''' event handler does real work.
    ''' </summary>
    Private pos As HitPosition = Nothing
    ''' <summary>
    ''' Holds the CaseSlabGeomerie component. Most layout steps only act when it is a
    ''' Case2SlabGeometrie; for Case5 and Case6 they also cast it to Case5SlabGeometrie or
    ''' Case6SlabGeometrie.
    ''' </summary>
    Private geoData As IGeoData
    ''' <summary>
    ''' Supplies the heights H, V and hHIT used for the slab, the hit-element positions and the
    ''' dummy rectangles.
    ''' </summary>
    Private hHit As hHitGeometry
    ''' <summary>
    ''' Optional. It is re-read by setNose, and the nose polygon is only shaped when nh is above
    ''' zero.
    ''' </summary>
    Private noseGeo As NoseGeometry

    ''' <summary>
    ''' Only created for Case2 to Case6. After ModifySlab, point 0 is the start corner, point 1 lies
    ''' one slab length along x from it, and points 2 and 3 lie H above points 1 and 0. Walls,
    ''' offsets, pillars, loads and dimension lines are all positioned from these corners.
    ''' </summary>
    Dim slab As vp_Polygon
    Dim vtSlab As vp_Polygon
    Dim nose As vp_Polygon
    ''' <summary>
    ''' At each end, at most one of the wall and the height offset is created, and the other is left
    ''' Nothing. In x sections only the right end is filled.
    ''' </summary>
    Dim wallRight As CutWall
    Dim wallLeft As CutWall
    Dim border As vp_PolyLine
    Dim heightOffsetRight As CutHeightOffset
    Dim heightOffsetLeft As CutHeightOffset
    Dim pillarLeft As CutSupport
    Dim pillarRight As CutSupport

    ''' <summary>
    ''' For each side, either a hit-element graphic or a dummy polygon is present after
    ''' ModifyElements, never both.
    ''' </summary>
    Private hitElementLeft As DetailGraphicElementCut
    Private hitElementRight As DetailGraphicElementCut
    Private hitDummyLeft As vp_Polygon
    Private hitDummyRight As vp_Polygon

    ''' <summary>
    ''' These are created in CreateNewGraphic depending on direction and case, and they stay Nothing
    ''' otherwise. ModifyLines and setColorsAndBindings rely on that same selection.
    ''' </summary>
    Private dimLineHitLeft As vp_Dimensional_Line
    Private dimLineHitRight As vp_Dimensional_Line
    Private dimLineL As vp_Dimensional_Line
    Private dimLineLSt As vp_Dimensional_Line
    Private dimLineH As vp_Dimensional_Line
    Private dimLineV As vp_Dimensional_Line
    Private dimLineHeighOffsetRight As vp_Dimensional_Line
    Private dimLineHeighOffsetLeft As vp_Dimensional_Line
    ''' <summary>
    ''' Start corner of the section. It is set by the constructor and by MoveTo, and every child
    ''' position is derived from it.
    ''' </summary>
    Private point As New PointF
    Private description As vp_Text
    Private name As String
    Private parent As GeoCutCollection

    Private direction As ExtraLineLoad.DirectionType
    ''' <summary>
    ''' Gap reserved for the hit element between the slab edge and the wall or offset.
    ''' SetInsulationWidth resets it to 0.08 on each call and may raise it to 0.12.
    ''' </summary>
    Private elementWidth As Double = 0.08
    ''' <summary>
    ''' Horizontal extent reserved for a left wall in y sections. With elementWidth 0.08 and point.X
    ''' 0, the slab starts at x = 1.28.
    ''' </summary>
    Private Const wallWidth As Double = 1.2
    ''' <summary>
    ''' Spacing used for the caption below the loads, the h dimension line left of the slab and the
    ''' lift of Digit offset dimension lines.
    ''' </summary>
    Private Const marginText As Double = 0.1
    Private loads As LoadList2D
    ''' <summary>
    ''' Geometry case name, for example "Case3". It is re-read in ModifyGraphic, and most branching
    ''' in this class is a string comparison against it.
    ''' </summary>
    Private geoCase As String


#Region "BindingStuff"

    Private ReadOnly m_serviceContainer As IServiceProvider
    ''' <summary>
    ''' Colour bindings created by setColorsAndBindings. They are disposed and cleared before each
    ''' rebuild so that repeated calls do not stack bindings.
    ''' </summary>
    Private ReadOnly m_bindings As New List(Of LambdaBinding)
#End Region

    ''' <summary>
    ''' Both fields refer to the same HitBearingBase component. Y-direction code additionally casts
    ''' it to HitBearingCase3 to reach the Y-parallel data.
    ''' </summary>
    Private bearingCase As HitBearingBase
    Private bearingData As IBearingData

    ''' <summary>
    ''' Throws through ThrowIfNull when serviceContainer is Nothing. The calculation handlers are
    ''' only attached when an ICalculation service exists, and FreeObject detaches them again.
    ''' </summary>
    Public Sub New(serviceContainer As IServiceProvider, _Viewport As vp_Viewport, ByRef parent As GeoCutCollection, direction As ExtraLineLoad.DirectionType, startPointX As Double, startPointY As Double)
        MyBase.New(_Viewport)
        m_serviceContainer = serviceContainer.ThrowIfNull("serviceContainer")

        Me.direction = direction

        point.X = startPointX
        point.Y = startPointY

        calculation = m_serviceContainer.GetService(Of ICalculation)()
        If calculation IsNot Nothing Then
            AddHandler calculation.Cleared, AddressOf calculation_Cleared
            AddHandler calculation.Calculated, AddressOf calculation_Calculated
        End If
        hitSelection = m_serviceContainer.GetService(Of IHitSelection)()
    End Sub

    ''' <summary>
    ''' In MB program mode, dimension lines are neither hoverable nor editable; every place that
    ''' sets allowMouseOver or allowEdit reads this property.
    ''' </summary>
    Protected ReadOnly Property IsMBControled As Boolean
        Get
            Return ProgramProperties.ProgramMode = EProgramMode.MB
        End Get
    End Property

    ''' <summary>
    ''' SetInsulationWidth must run before CreateNewGraphic, because the first layout pass uses
    ''' elementWidth to place the walls, offsets and hit elements.
    ''' </summary>
    Public Sub Init(position As HitPosition) Implements IHITGraphic.Init
        Clear()
        pos = position
        geoData = pos.Geometry.GetComponent(Of CaseSlabGeomerie)

        hHit = pos.Geometry.GetComponent(Of hHitGeometry)
        noseGeo = pos.Geometry.GetComponent(Of NoseGeometry)

        geoCase = pos.Geometry.GeometryCase
        SetInsulationWidth()
        CreateNewGraphic()
    End Sub


    ''' <summary>
    ''' Only the "Geometry" specification changes anything: it hides the loads. This needs Init to
    ''' have created loads first.
    ''' </summary>
    Public Sub InitPrinting(ByVal specification As String) Implements IHITGraphic.InitPrinting
        Select Case specification
            Case "Geometry"
                loads.Visible = False
        End Select
    End Sub

    ''' <summary>
    ''' changedProperty is matched by substring, so a single name can trigger several branches.
    ''' Unless it mentions "Load", the main dimension lines are first zeroed with empty text and
    ''' then redrawn by ModifyLines at the end.
    ''' </summary>
    Public Sub Modify(changedProperty As String) Implements IHITGraphic.Modify
        SetInsulationWidth()
        If Not changedProperty.Contains("Load") Then
            If dimLineH IsNot Nothing Then dimLineH.SetValue(0, 0, 0, 0, "")
            If dimLineV IsNot Nothing Then dimLineV.SetValue(0, 0, 0, 0, "")
            If dimLineL IsNot Nothing Then dimLineL.SetValue(0, 0, 0, 0, "")
            If dimLineLSt IsNot Nothing Then dimLineLSt.SetValue(0, 0, 0, 0, "")
            If dimLineHitLeft IsNot Nothing Then dimLineHitLeft.SetValue(0, 0, 0, 0, "")
            If dimLineHitRight IsNot Nothing Then dimLineHitRight.SetValue(0, 0, 0, 0, "")
        End If

        ' An insulation-width change relays out the graphic with the new elementWidth that
        ' SetInsulationWidth has just set.
        If changedProperty.Contains("InsulatingWidth") Then
            ModifyGraphic()
            ModifyElements()
        End If

        ' Geometry changes take priority over Support, and Support over Load. A name containing
        ' both "Geometry" and "Before" skips this branch and can still fall through to the Support
        ' or Load branch.
        If (changedProperty.Contains("Geometrie") OrElse changedProperty.Contains("Geometry")) AndAlso Not changedProperty.Contains("Before") Then
            ModifyGraphic()
            ModifyElements()
            loads.Modify(changedProperty)
        ElseIf changedProperty.Contains("Support") Then
            ModifyAdditionalSupports()
        ElseIf changedProperty.Contains("Load") Then
            loads.Modify(changedProperty)
            ' Keeps the loads anchored at the slab's x start and at its top edge, taken from
            ' points 0 and 2.
            loads.MoveTo(slab.Point(0).X, slab.Point(2).Y)
        End If
        ModifyLines()
        SetBounds()
        ' The caption is placed marginText past the bottom of the loads' bounds (Y + Height), so
        ' it follows any change in the loads' size.
        If description IsNot Nothing Then description.MoveTo(point.X, (loads.Bounds.Y + loads.Bounds.Height) + marginText)
    End Sub

#Region "CreateGraphic"
    ''' <summary>
    ''' Builds every child once for the current case and direction and then runs the first full
    ''' layout pass. Children that are created later, such as hit elements, depend on the fields set
    ''' here being Nothing where they do not apply.
    ''' </summary>
    Private Sub CreateNewGraphic()

        Select Case geoCase
            Case "Case2", "Case3", "Case4", "Case5", "Case6"
                slab = New vp_Polygon
                slab.CreatePoints(4)
                Add(slab)
            Case Else
                slab = Nothing
        End Select

        ' Reads the bearing before the end graphics are chosen, because whether an end gets a wall
        ' or a height offset depends on the bearing.
        bearingData = pos.Bearing.GetComponent(Of HitBearingBase)()
        bearingCase = CType(bearingData, HitBearingBase)
        Dim offsetType As HeightOffsetType
        Dim offsetWidth As Linear = Linear.Create(0, Linear.m)
        Dim bearingPart As BearingPart = Nothing

        ' The right offset dimension line always exists. The left one is only needed in Case3,
        ' Case4 and Case5, the only cases that can get a left height offset.
        dimLineHeighOffsetRight = New vp_Dimensional_Line(Viewport)
        Add(dimLineHeighOffsetRight)
        If geoCase.Equals("Case3") Or geoCase.Equals("Case4") Or geoCase.Equals("Case5") Then
            dimLineHeighOffsetLeft = New vp_Dimensional_Line(Viewport)
            Add(dimLineHeighOffsetLeft)

        Else
            dimLineHeighOffsetLeft = Nothing
        End If
        ' Right end of an x section. A V piece with a defined X-parallel offset, or an X bearing
        ' part found by BearingPartsContainsOffset, produces a height offset; otherwise a wall is
        ' drawn. Because Or does not short-circuit, the search always runs and fills the ByRef
        ' outputs. For a V piece it returns False at once and leaves bearingPart Nothing.
        If direction = ExtraLineLoad.DirectionType.x Then
            If (bearingCase.Piece = BearingPieceType.V AndAlso Not bearingCase.HeightOffsetParallelToX.OffsetType.Equals(HeightOffsetType.Undefined)) Or
               BearingPartsContainsOffset(bearingCase, True, offsetType, offsetWidth, bearingPart) Then
                ' When no bearing part was found, the offset comes from the whole bearing's
                ' X-parallel setting; otherwise it comes from the selected part.
                If bearingPart Is Nothing Then
                    offsetType = bearingCase.HeightOffsetParallelToX.OffsetType
                    offsetWidth = Linear.Create(bearingCase.HeightOffsetParallelToX.Width(Linear.m))
                Else
                    offsetType = bearingPart.HeightOffsetType
                    offsetWidth = Linear.Create(bearingPart.HeightOffsetWidth(Linear.m))
                End If
                wallRight = Nothing
                heightOffsetRight = New CutHeightOffset(m_serviceContainer, Viewport, CutHeightOffset.ELocation.RIGHT, direction, offsetType, offsetWidth)
                Add(heightOffsetRight)
                heightOffsetRight.Init(pos)
                Dim TagToSet As Integer = 0
                ' The line's Tag carries the selected bearing part's hash code, or 0 when the
                ' offset belongs to the whole bearing.
                If Not bearingPart Is Nothing Then TagToSet = bearingPart.GetHashCode
                SetDimensionalLineEditProperies(dimLineHeighOffsetRight, "b_behind", TagToSet)
            Else
                heightOffsetRight = Nothing
                wallRight = New CutWall(m_serviceContainer, Viewport, CutWall.ELocation.RIGHT)
                Add(wallRight)
                wallRight.Init(pos)
            End If
        End If


        If direction = ExtraLineLoad.DirectionType.y Then
            ' Y sections need the bearing to be a HitBearingCase3 or a type derived from it, since
            ' the Y-parallel offset and the Y bearing parts are read from it.
            Dim bearingCase3 As HitBearingCase3 = CType(bearingData, HitBearingCase3)
            ' Only Case3 has a right end in y sections; in other cases the right end fields keep
            ' their earlier values.
            If geoCase.Equals("Case3") Then
                If (bearingCase.Piece = BearingPieceType.V AndAlso Not bearingCase3.HeightOffsetParallelToY.OffsetType.Equals(HeightOffsetType.Undefined)) Or
                   BearingPartsContainsOffset(bearingCase, False, offsetType, offsetWidth, bearingPart) Then
                    If bearingPart Is Nothing Then
                        offsetType = bearingCase3.HeightOffsetParallelToY.OffsetType
                        offsetWidth = Linear.Create(bearingCase3.HeightOffsetParallelToY.Width(Linear.m))
                    Else
                        offsetType = bearingPart.HeightOffsetType
                        offsetWidth = Linear.Create(bearingPart.HeightOffsetWidth(Linear.m))
                    End If
                    wallRight = Nothing
                    heightOffsetRight = New CutHeightOffset(m_serviceContainer, Viewport, CutHeightOffset.ELocation.RIGHT, direction, offsetType, offsetWidth)
                    Add(heightOffsetRight)
                    heightOffsetRight.Init(pos)
                    Dim TagToSet As Integer = 0
                    If Not bearingPart Is Nothing Then TagToSet = bearingPart.GetHashCode
                    SetDimensionalLineEditProperies(dimLineHeighOffsetRight, "b_right", TagToSet)
                Else
                    heightOffsetRight = Nothing
                    wallRight = New CutWall(m_serviceContainer, Viewport, CutWall.ELocation.RIGHT)
                    Add(wallRight)
                    wallRight.Init(pos)
                End If
            End If
            'linke Wand
            If Not bearingCase3 Is Nothing And ((bearingCase.Piece = BearingPieceType.V AndAlso Not bearingCase3.HeightOffsetParallelToY.OffsetType.Equals(HeightOffsetType.Undefined)) Or
               BearingPartsContainsOffset(bearingCase, False, offsetType, offsetWidth, bearingPart)) Then
                ' Left end of a y section. The check uses the same inputs as the right-end check,
                ' but the graphic is only built for Case3, Case4 and Case5; other cases leave both
                ' left fields Nothing.
                If bearingPart Is Nothing Then
                    offsetType = bearingCase3.HeightOffsetParallelToY.OffsetType
                    offsetWidth = Linear.Create(bearingCase3.HeightOffsetParallelToY.Width(Linear.m))
                Else
                    offsetType = bearingPart.HeightOffsetType
                    offsetWidth = Linear.Create(bearingPart.HeightOffsetWidth(Linear.m))
                End If
                wallLeft = Nothing
                Select Case geoCase
                    Case "Case3", "Case4", "Case5"
                        heightOffsetLeft = New CutHeightOffset(m_serviceContainer, Viewport, CutHeightOffset.ELocation.LEFT, direction, offsetType, offsetWidth)
                        Add(heightOffsetLeft)
                        heightOffsetLeft.Init(pos)
                        Dim TagToSet As Integer = 0
                        If Not bearingPart Is Nothing Then TagToSet = bearingPart.GetHashCode
                        SetDimensionalLineEditProperies(dimLineHeighOffsetLeft, "b_left", TagToSet)
                    Case Else
                        heightOffsetLeft = Nothing
                End Select
            Else
                heightOffsetLeft = Nothing
                Select Case geoCase
                    Case "Case3", "Case4", "Case5"
                        wallLeft = New CutWall(m_serviceContainer, Viewport, CutWall.ELocation.LEFT)
                        Add(wallLeft)
                        wallLeft.Init(pos)

                    Case Else
                        wallLeft = Nothing
                End Select
            End If
        End If

        ' Pillars: Case4 and Case5 get a right pillar in y sections, and Case4, Case5 and Case6
        ' get a left pillar in x sections. Their visibility and position are set later in
        ' ModifyAdditionalSupports.
        Select Case geoCase
            Case "Case4", "Case5", "Case6"
                Select Case direction
                    Case ExtraLineLoad.DirectionType.y
                        If geoCase = "Case4" OrElse geoCase = "Case5" Then
                            pillarRight = New CutSupport(Viewport)
                            Add(pillarRight)
                            pillarRight.Init(pos)
                        End If
                    Case ExtraLineLoad.DirectionType.x
                        pillarLeft = New CutSupport(Viewport)
                        Add(pillarLeft)
                        pillarLeft.Init(pos)
                End Select
            Case Else
                pillarLeft = Nothing
                pillarRight = Nothing
        End Select

        ' dimLineL and dimLineV exist in both directions. ModifyLines expects dimLineH and
        ' dimLineHitRight in x sections (plus dimLineLSt in Case6), and dimLineHitLeft in y
        ' sections (plus dimLineHitRight in Case3).
        dimLineL = New vp_Dimensional_Line(Viewport)
        Add(dimLineL)

        dimLineV = New vp_Dimensional_Line(Viewport)
        Add(dimLineV)

        If direction = ExtraLineLoad.DirectionType.x Then
            dimLineH = New vp_Dimensional_Line(Viewport)
            Add(dimLineH)

            dimLineHitRight = New vp_Dimensional_Line(Viewport)
            Add(dimLineHitRight)

            If geoCase.Equals("Case6") Then
                dimLineLSt = New vp_Dimensional_Line(Viewport)
                Add(dimLineLSt)
            End If
        ElseIf direction = ExtraLineLoad.DirectionType.y Then

            dimLineHitLeft = New vp_Dimensional_Line(Viewport)
            Add(dimLineHitLeft)
            If geoCase.Equals("Case3") Then
                dimLineHitRight = New vp_Dimensional_Line(Viewport)
                Add(dimLineHitRight)
            End If
        End If

        ' Caption text is the resource for section A-A in x sections and B-B in y sections.
        Select Case direction
            Case ExtraLineLoad.DirectionType.x
                name = My.Resources.SectionAA
            Case ExtraLineLoad.DirectionType.y
                name = My.Resources.SectionBB
        End Select
        ' The loads are created and initialised before the first layout pass, because ModifySlab
        ' moves them and the caption is placed from their bounds.
        loads = New LoadList2D(m_serviceContainer, Viewport, direction)
        Add(loads)
        loads.Init(pos)

        description = New vp_Text(Viewport)
        Add(description)


        ' The nose polygon must exist before ModifyGraphic, because ModifySlab writes its four
        ' points in x sections.
        setNose()

        ' The order matters: ModifyGraphic places the slab, walls, offsets and pillars;
        ' ModifyElements places the hit elements at the slab edges; ModifyLines measures the
        ' finished shapes.
        ModifyGraphic()
        ModifyElements()
        ModifyLines()

        description.SetValue(point.X, (loads.Bounds.Y + loads.Bounds.Height) + marginText, name, Viewport.Font)

        ' Runs after every child exists, so each non-Nothing child gets its colour binding. It
        ' replaces the bindings that setNose already created.
        setColorsAndBindings()
        SetBounds()
    End Sub

    ''' <summary>
    ''' Returns True when a bearing part with a defined height offset exists, and reports the one
    ''' whose cumulative position lies closest to the middle of the edge (B/2 for X parts, L/2 for Y
    ''' parts). Each part's x0 is added to a running sum. A part with an offset is taken when its
    ''' distance from the middle is no more than the best distance so far, so a later part wins
    ''' ties. Example: B = 4, parts x0 = 0.5, 1.0, 1.5 with offsets on the first and third: sums 0.5
    ''' (distance 1.5, taken) and 3.0 (distance 1.0, taken), so the third part is reported.
    ''' </summary>
    Private Function BearingPartsContainsOffset(bearingData As HitBearingBase, parallelToX As Boolean, ByRef offsetType As HeightOffsetType, ByRef offsetWidth As Linear, ByRef bearingPart As BearingPart) As Boolean
        ' V pieces never use per-part offsets. The outputs are left unchanged and the callers fall
        ' back to the whole bearing's offset.
        If bearingData.Piece = BearingPieceType.V Then Return False
        Dim hasOffset As Boolean = False
        Dim slabGeo As Case2SlabGeometrie = CType(geoData, Case2SlabGeometrie)
        ' The search starts with the larger of B and L as the best distance, so any part within
        ' the slab's extent can be the first one taken.
        Dim availableSpace As Linear = Linear.Create(Math.Max(slabGeo.B(Linear.m), slabGeo.L(Linear.m)), SellaVia.Measurement.Linear.m)
        Dim sumLength As Double = 0
        ' offsetType and offsetWidth are reset even when nothing is found. bearingPart is only
        ' written on a match, so it keeps the caller's value otherwise.
        offsetType = HeightOffsetType.Undefined
        offsetWidth = SellaVia.Measurement.Linear.Create(0, SellaVia.Measurement.Linear.m)
        Dim halfD = (slabGeo.B(Linear.m) / 2)
        Dim halfB = slabGeo.L(Linear.m) / 2

        If parallelToX Then
            For x = 0 To bearingData.XBearingParts.Count - 1
                ' Every part's x0 is accumulated, including parts without an offset, so sumLength
                ' is the position reached after this part.
                sumLength += bearingData.XBearingParts(x).x0(Linear.m)
                If Not bearingData.XBearingParts(x).HeightOffsetType.Equals(HeightOffsetType.Undefined) Then
                    If sumLength <= halfD Then
                        If halfD - sumLength <= availableSpace.Value(Linear.m) Then
                            offsetType = bearingData.XBearingParts(x).HeightOffsetType
                            offsetWidth = Linear.Create(bearingData.XBearingParts(x).HeightOffsetWidth(Linear.m), Linear.m)
                            bearingPart = bearingData.XBearingParts(x)
                            hasOffset = True
                            ' Shrinks the best distance to this part's distance from the middle,
                            ' so only parts at least as close can replace it.
                            availableSpace = Linear.Create(Math.Min(halfD - sumLength, availableSpace.Value(Linear.m)), Linear.m)
                        End If
                    Else
                        If sumLength - halfD <= availableSpace.Value(Linear.m) Then
                            offsetType = bearingData.XBearingParts(x).HeightOffsetType
                            offsetWidth = Linear.Create(bearingData.XBearingParts(x).HeightOffsetWidth(Linear.m), Linear.m)
                            bearingPart = bearingData.XBearingParts(x)
                            hasOffset = True
                            availableSpace = Linear.Create(Math.Min(sumLength - halfD, availableSpace.Value(Linear.m)), Linear.m)
                        End If
                    End If
                End If
            Next
        Else
            ' The Y parts exist only on HitBearingCase3, so y searches need that bearing type.
            Dim lacaseBearing As HitBearingCase3 = CType(bearingData, HitBearingCase3)
            For y = 0 To lacaseBearing.YBearingParts.Count - 1
                sumLength += lacaseBearing.YBearingParts(y).x0(Linear.m)
                If Not lacaseBearing.YBearingParts(y).HeightOffsetType.Equals(HeightOffsetType.Undefined) Then
                    If sumLength <= halfB Then
                        If halfB - sumLength <= availableSpace.Value(Linear.m) Then
                            offsetType = lacaseBearing.YBearingParts(y).HeightOffsetType
                            offsetWidth = Linear.Create(lacaseBearing.YBearingParts(y).HeightOffsetWidth(Linear.m), Linear.m)
                            bearingPart = lacaseBearing.YBearingParts(y)
                            hasOffset = True
                            availableSpace = Linear.Create(Math.Min(halfB - sumLength, availableSpace.Value(Linear.m)), Linear.m)
                        End If
                    Else
                        If sumLength - halfB <= availableSpace.Value(Linear.m) Then
                            offsetType = lacaseBearing.YBearingParts(y).HeightOffsetType
                            offsetWidth = Linear.Create(lacaseBearing.YBearingParts(y).HeightOffsetWidth(Linear.m), Linear.m)
                            bearingPart = lacaseBearing.YBearingParts(y)
                            hasOffset = True
                            availableSpace = Linear.Create(Math.Min(sumLength - halfB, availableSpace.Value(Linear.m)), Linear.m)
                        End If
                    End If
                End If
            Next
        End If
        Return hasOffset
    End Function

#End Region

#Region "Modify"
    ''' <summary>
    ''' The id string identifies which dimension the line stands for, and editing is blocked in MB
    ''' mode. The tag links the line to a bearing part when one is used.
    ''' </summary>
    Private Sub SetDimensionalLineEditProperies(dl As vp_Dimensional_Line, id As String, tag As Object)
        dl.ID = id
        dl.allowMouseOver = Not IsMBControled
        dl.allowEdit = Not IsMBControled
        dl.Tag = tag
    End Sub

    ''' <summary>
    ''' Re-reads geoCase first so that all the following steps branch on the current case. The slab
    ''' is placed before the walls, offsets and supports because those read slab points.
    ''' </summary>
    Private Sub ModifyGraphic()
        geoCase = pos.Geometry.GeometryCase
        ModifySlab()
        ModifyWall()
        ModifyHeightOffset()
        ModifyAdditionalSupports()
    End Sub

    ''' <summary>
    ''' Rectangle layout of the slab. In x sections its width is L (Lky in Case5); in y sections for
    ''' Case3 to Case5 it is B (Lkx in Case5). Its height is hHit.H. It ends by moving the loads to
    ''' the slab's top-left corner.
    ''' </summary>
    Private Sub ModifySlab()
        If TypeOf geoData Is Case2SlabGeometrie Then
            Dim case2Geo As Case2SlabGeometrie = CType(geoData, Case2SlabGeometrie)
            Select Case direction
                Case ExtraLineLoad.DirectionType.x
                    Dim dim1 As Double = case2Geo.L(Linear.m)
                    If geoCase.Equals("Case5") Then
                        dim1 = CType(geoData, Case5SlabGeometrie).Lky(Linear.m)
                    End If

                    slab.SetPoint(0, point.X, point.Y)
                    slab.SetPointDelta(1, dim1, 0)
                    slab.SetPointDelta(2, 0, hHit.H(Linear.m))
                    slab.SetPointDelta(3, -dim1, 0)
                    ' The nose is shaped at the origin: nb wide, nh high, with its top edge
                    ' running back by nt. It is then moved so that it starts nb before the slab's
                    ' right end, on the slab top. Example: L = 3, nb = 0.2 gives a nose from
                    ' point.X + 2.8 to point.X + 3.0.
                    If noseGeo IsNot Nothing AndAlso noseGeo.nh(Linear.m) > 0 Then
                        nose.SetPoint(0, 0, 0)
                        nose.SetPointDelta(1, noseGeo.nb(Linear.m), 0)
                        nose.SetPointDelta(2, 0, noseGeo.nh(Linear.m))
                        nose.SetPointDelta(3, -noseGeo.nt(Linear.m), 0)
                        nose.Move(slab.Point(1).X - noseGeo.nb(Linear.m), slab.Point(2).Y)
                    End If
                Case ExtraLineLoad.DirectionType.y
                    Select Case geoCase
                        Case "Case3", "Case4", "Case5"
                            ' In y sections the slab starts after whatever fills the left end,
                            ' plus elementWidth. A V piece uses wallWidth when its Y-parallel
                            ' offset is undefined and the offset width otherwise; an H piece uses
                            ' the found bearing part's offset width, or wallWidth when none is
                            ' found. Example: wall, elementWidth 0.08, point.X 0 gives x = 1.28.
                            Dim bearingCase3 As HitBearingCase3 = CType(bearingData, HitBearingCase3)
                            Dim dim2 As Double = case2Geo.B(Linear.m)
                            If geoCase.Equals("Case5") Then
                                dim2 = CType(geoData, Case5SlabGeometrie).Lkx(Linear.m)
                            End If

                            Dim offsetType As HeightOffsetType
                            Dim offsetWidth As Linear = Linear.Create(0, Linear.m)
                            Dim bearingPart As New BearingPart
                            ' The search result decides the H-piece case; bearingPart starts as a
                            ' new instance so its width can be read.
                            Dim result As Boolean = BearingPartsContainsOffset(bearingCase3, False, offsetType, offsetWidth, bearingPart)
                            Dim pointX As Double
                            Select Case bearingCase3.Piece
                                Case BearingPieceType.V
                                    If bearingCase3.HeightOffsetParallelToY.OffsetType.Equals(HeightOffsetType.Undefined) Then
                                        pointX = wallWidth + elementWidth + point.X
                                    Else
                                        pointX = bearingCase3.HeightOffsetParallelToY.Width(Linear.m) + elementWidth + point.X
                                    End If
                                Case BearingPieceType.H
                                    If result Then
                                        pointX = bearingPart.HeightOffsetWidth(Linear.m) + elementWidth + point.X
                                    Else
                                        pointX = wallWidth + elementWidth + point.X
                                    End If
                            End Select

                            slab.SetPoint(0, pointX, point.Y)
                            slab.SetPointDelta(1, dim2, 0)
                            slab.SetPointDelta(2, 0, hHit.H(Linear.m))
                            slab.SetPointDelta(3, -dim2, 0)
                    End Select
            End Select
            loads.MoveTo(slab.Point(0).X, slab.Point(2).Y)
        End If


    End Sub

    ''' <summary>
    ''' Rebuilds the slab outline as a profiled polygon instead of the plain rectangle. This only
    ''' happens in y sections for Case3, Case4 and Case5, and only when changedProperty contains
    ''' "HIT_VT_Element". All profile dimensions are given in millimetres and converted to metres.
    ''' calculation_Cleared restores the four-point rectangle.
    ''' </summary>
    Private Sub ModifySlab(changedProperty As String)
        If changedProperty.Contains("HIT_VT_Element") Then

            slab.Clear()

            Dim dy As Double = Linear.Convert(71, Linear.mm, Linear.m)
            Dim xd As Double = Linear.Convert(101, Linear.mm, Linear.m)
            Dim yc As Double = Linear.Convert(2.5, Linear.mm, Linear.m)
            Dim pc As New vp_Point
            ' hyc is the part of the slab height H not covered by the fixed profile steps. The
            ' vertical sides rise by 47.5 mm plus hyc and later fall back by the same amount, so
            ' the outline closes at its starting height.
            Dim hyc As Double = hHit.H(Linear.m) - Linear.Convert(154.5, Linear.mm, Linear.m)

            Dim ptVT1 As vp_Point = New vp_Point
            Dim ptVT2 As vp_Point = New vp_Point
            Dim ptVT3 As vp_Point = New vp_Point
            Dim ptVT4 As vp_Point = New vp_Point

            If TypeOf geoData Is Case2SlabGeometrie Then
                Dim case2Geo As Case2SlabGeometrie = CType(geoData, Case2SlabGeometrie)
                Select Case direction
                    Case ExtraLineLoad.DirectionType.y
                        Select Case geoCase
                            Case "Case3", "Case4", "Case5"
                                Dim lks As Double = case2Geo.B(Linear.m)
                                If geoCase.Equals("Case5") Then
                                    lks = CType(geoData, Case5SlabGeometrie).Lkx(SellaVia.Measurement.Linear.m)
                                End If

                                ' The outline starts dy past the left wall reserve, so the profile
                                ' begins at wallWidth + dy from the start point.
                                slab.NewPoint(wallWidth + dy + point.X, point.Y)
                                slab.NewPointDelta(lks + (elementWidth - dy) * 2, 0)
                                slab.NewPointDelta(0, yc)


                                ' Stores the corner reached before the first curve, because the
                                ' point after the curve is placed 30 mm along and 20 mm up from
                                ' it.
                                pc = slab.LastPoint

                                slab.CreateCurve(yc, 0, -58, 20)

                                slab.NewPoint(pc.X + Linear.Convert(30, Linear.mm, Linear.m), pc.Y + Linear.Convert(20, Linear.mm, Linear.m))


                                slab.NewPointDelta(0, Linear.Convert(25, Linear.mm, Linear.m))
                                slab.NewPointDelta(Linear.Convert(-10, Linear.mm, Linear.m), 0)
                                slab.NewPointDelta(0, Linear.Convert(7.5, Linear.mm, Linear.m))
                                slab.NewPointDelta(Linear.Convert(-21, Linear.mm, Linear.m), 0)
                                slab.NewPointDelta(Linear.Convert(-29, Linear.mm, Linear.m), Linear.Convert(52, Linear.mm, Linear.m))
                                slab.NewPointDelta(0, Linear.Convert(47.5, Linear.mm, Linear.m) + hyc)
                                slab.NewPointDelta(-lks + (xd - elementWidth) * 2, 0)
                                slab.NewPointDelta(0, -hyc - Linear.Convert(47.5, Linear.mm, Linear.m))
                                slab.NewPointDelta(Linear.Convert(-29, Linear.mm, Linear.m), Linear.Convert(-52, Linear.mm, Linear.m))
                                slab.NewPointDelta(Linear.Convert(-21, Linear.mm, Linear.m), 0)
                                slab.NewPointDelta(0, Linear.Convert(-7.5, Linear.mm, Linear.m))
                                slab.NewPointDelta(Linear.Convert(-10, Linear.mm, Linear.m), 0)
                                slab.NewPointDelta(0, Linear.Convert(-25, Linear.mm, Linear.m))


                                ' The closing curve is anchored from the last outline point. ptVT1
                                ' lies yc away from ptVT2 along a direction 32 degrees from
                                ' vertical, and the curve is drawn back along the reverse of that
                                ' vector.
                                ptVT4 = slab.LastPoint
                                ptVT3.X = ptVT4.X + Linear.Convert(30, Linear.mm, Linear.m)
                                ptVT3.Y = ptVT4.Y - Linear.Convert(22.5, Linear.mm, Linear.m) + yc
                                ptVT2.X = ptVT3.X - yc
                                ptVT2.Y = ptVT3.Y
                                ptVT1.X = ptVT2.X + yc * Math.Sin(32 * Math.PI / 180)
                                ptVT1.Y = ptVT2.Y + yc * Math.Cos(32 * Math.PI / 180)

                                slab.NewPoint(ptVT1)
                                slab.CreateCurve(-yc * Math.Sin(32 * Math.PI / 180), -yc * Math.Cos(32 * Math.PI / 180), -58, 20)
                        End Select

                End Select
            End If
        End If

    End Sub

    ''' <summary>
    ''' The left wall sits at the start point. The right wall sits one elementWidth past the slab's
    ''' right end. The right wall is moved when the Case4 and Case5 type tests give the same answer,
    ''' or in any x section.
    ''' </summary>
    Private Sub ModifyWall()
        If TypeOf geoData Is Case2SlabGeometrie Then
            Dim case2Geo As Case2SlabGeometrie = CType(geoData, Case2SlabGeometrie)
            If wallLeft IsNot Nothing Then
                wallLeft.MoveTo(point.X, point.Y)
            End If
            If wallRight IsNot Nothing AndAlso ((TypeOf geoData Is Case4SlabGeometrie) = (TypeOf geoData Is Case5SlabGeometrie) Or direction = ExtraLineLoad.DirectionType.x) Then
                wallRight.MoveTo(slab.Point(1).X + elementWidth, slab.Point(1).Y)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Height offsets use the same anchors as the walls: the start point on the left, and slab
    ''' point 1 plus elementWidth on the right.
    ''' </summary>
    Private Sub ModifyHeightOffset()
        If heightOffsetLeft IsNot Nothing Then
            heightOffsetLeft.MoveTo(point.X, point.Y)
        End If
        If heightOffsetRight IsNot Nothing Then
            heightOffsetRight.MoveTo(slab.Point(1).X + elementWidth, slab.Point(1).Y)
        End If
    End Sub

    ''' <summary>
    ''' Sets pillar visibility from the bearing flags and places each visible pillar one radius
    ''' below a slab corner, converting it to pillar form once. Case4 uses CornerPointSupport for
    ''' both sides, Case5 uses RightPointSupport and LeftPointSupport, and Case6 x sections always
    ''' show the left pillar. Hidden pillars are moved to 0,0.
    ''' </summary>
    Private Sub ModifyAdditionalSupports()
        Select Case pos.Geometry.GeometryCase
            Case "Case4"
                Dim bearing4 As HitBearingCase4 = CType(pos.Bearing.GetComponent(Of HitBearingCase4), HitBearingCase4)
                Select Case direction
                    Case ExtraLineLoad.DirectionType.y
                        pillarRight.Visible = bearing4.CornerPointSupport
                        If pillarRight.Visible Then
                            If Not pillarRight.IsPillar Then
                                pillarRight.toPillar()
                            End If
                            pillarRight.MoveTo(slab.Point(1).X, slab.Point(1).Y - pillarRight.Radius)
                        Else
                            pillarRight.MoveTo(0, 0)
                        End If

                    Case ExtraLineLoad.DirectionType.x
                        pillarLeft.Visible = bearing4.CornerPointSupport
                        If pillarLeft.Visible Then
                            If Not pillarLeft.IsPillar Then
                                pillarLeft.toPillar()
                            End If
                            ' The left pillar's x is taken from the slab start and its y is set to
                            ' -Radius.
                            pillarLeft.MoveTo(slab.Point(0).X, -pillarLeft.Radius)
                        Else
                            pillarLeft.MoveTo(0, 0)
                        End If
                End Select
            Case "Case5"
                Dim bearing5 As HitBearingCase5 = CType(pos.Bearing.GetComponent(Of HitBearingCase5), HitBearingCase5)
                Select Case direction
                    Case ExtraLineLoad.DirectionType.y
                        pillarRight.Visible = bearing5.RightPointSupport
                        If pillarRight.Visible Then
                            If Not pillarRight.IsPillar Then
                                pillarRight.toPillar()
                            End If
                            pillarRight.MoveTo(slab.Point(1).X, slab.Point(1).Y - pillarRight.Radius)
                        Else
                            pillarRight.MoveTo(0, 0)
                        End If

                    Case ExtraLineLoad.DirectionType.x
                        pillarLeft.Visible = bearing5.LeftPointSupport
                        If pillarLeft.Visible Then
                            If Not pillarLeft.IsPillar Then
                                pillarLeft.toPillar()
                            End If
                            pillarLeft.MoveTo(slab.Point(0).X, -pillarLeft.Radius)
                        Else
                            pillarLeft.MoveTo(0, 0)
                        End If
                End Select
            Case "Case6"
                If direction = ExtraLineLoad.DirectionType.x Then
                    Dim case6Geo As Case6SlabGeometrie = CType(geoData, Case6SlabGeometrie)
                    If Not pillarLeft.IsPillar Then
                        pillarLeft.toPillar()
                    End If
                    ' The Case6 pillar stands LSt back from the slab's right end. Example: right
                    ' end at 3.0 and LSt 0.5 gives x = 2.5.
                    pillarLeft.MoveTo(slab.Point(1).X - case6Geo.LSt(Linear.m), -pillarLeft.Radius)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Draws the dimension lines from the finished slab and end graphics, then sets the id and edit
    ''' rights of each line. Example for h: point (0,0) and H 0.25 give a line from (-0.1, 0.25)
    ''' down to (-0.1, 0). The v line runs along the slab's right edge in x sections and along its
    ''' left edge in y sections.
    ''' </summary>
    Private Sub ModifyLines()
        If TypeOf geoData Is Case2SlabGeometrie Then
            Dim case2Geo As Case2SlabGeometrie = CType(geoData, Case2SlabGeometrie)
            Select Case direction
                Case ExtraLineLoad.DirectionType.x
                    dimLineH.SetValue(point.X - marginText, point.Y + hHit.H(Linear.m), point.X - marginText, point.Y, "h = ")
                    dimLineH.ID = "h"
                    dimLineH.allowMouseOver = Not IsMBControled
                    dimLineH.allowEdit = Not IsMBControled

                    dimLineV.SetValue(slab.Point(1).X - marginText, slab.Point(1).Y + hHit.V(Linear.m), slab.Point(1).X - marginText, slab.Point(1).Y, "v = ")
                    dimLineV.ID = "v"
                    dimLineV.allowMouseOver = Not IsMBControled
                    dimLineV.allowEdit = Not IsMBControled

                    ' The offset width is measured across the offset graphic's bounds at slab top
                    ' height. For Digit offsets it is raised by marginText.
                    If heightOffsetRight IsNot Nothing Then
                        Dim h1 As Double = point.Y + hHit.H(Linear.m)
                        If heightOffsetRight.OffsetType = HeightOffsetType.Digit Then
                            h1 += marginText
                        End If
                        dimLineHeighOffsetRight.SetValue(heightOffsetRight.Bounds.Right, h1, heightOffsetRight.Bounds.Left, h1, "bx = ")
                    End If

                    ' Case6 places its lines lower: LSt at y = -0.2 and L and the hit gap at y =
                    ' -0.5. It exits early because it has already set the L line's flags itself.
                    If geoCase.Equals("Case6") Then
                        Dim case6Geo As Case6SlabGeometrie = CType(geoData, Case6SlabGeometrie)
                        dimLineLSt.SetValue(slab.Point(1).X - case6Geo.LSt(Linear.m), -0.2, slab.Point(1).X, -0.2, "LSt = ")
                        dimLineLSt.ID = "Lst"
                        dimLineLSt.allowMouseOver = Not IsMBControled
                        dimLineLSt.allowEdit = Not IsMBControled
                        dimLineL.SetValue(slab.Point(0).X, -0.5, slab.Point(1).X, -0.5, "L = ")
                        dimLineL.RightOpen = True
                        dimLineL.allowMouseOver = Not IsMBControled
                        dimLineL.allowEdit = Not IsMBControled
                        dimLineL.ID = "L"

                        dimLineHitRight.SetValue(slab.Point(1).X, -0.5, slab.Point(1).X + elementWidth, -0.5, "", vp_Dimensional_Line.DL_TextAlign.center)
                        Exit Sub
                    ElseIf geoCase.Equals("Case5") Then
                        dimLineL.SetValue(slab.Point(0).X, point.Y - 0.2, slab.Point(1).X, point.Y - 0.2, "Lky = ")
                        dimLineL.ID = "Lky"
                    Else
                        dimLineL.SetValue(slab.Point(0).X, point.Y - 0.2, slab.Point(1).X, point.Y - 0.2, "L = ")
                        dimLineL.ID = "L"
                    End If
                    dimLineL.RightOpen = True
                    dimLineL.allowMouseOver = Not IsMBControled
                    dimLineL.allowEdit = Not IsMBControled
                    ' The hit dimension spans the elementWidth gap from the slab's right end,
                    ' adjoining the L line that ends there.
                    dimLineHitRight.SetValue(slab.Point(1).X, point.Y - 0.2, slab.Point(1).X + elementWidth, point.Y - 0.2, "", vp_Dimensional_Line.DL_TextAlign.center)
                Case ExtraLineLoad.DirectionType.y
                    If geoCase.Equals("Case5") Then
                        dimLineL.SetValue(slab.Point(0).X, point.Y - 0.2, slab.Point(1).X, point.Y - 0.2, "Lkx = ")
                        dimLineL.ID = "Lkx"
                    Else
                        dimLineL.SetValue(slab.Point(0).X, point.Y - 0.2, slab.Point(1).X, point.Y - 0.2, "B = ")
                        dimLineL.ID = "B"
                    End If

                    dimLineV.SetValue(slab.Point(0).X - marginText, slab.Point(0).Y + hHit.V(Linear.m), slab.Point(0).X - marginText, slab.Point(0).Y, "v = ")
                    dimLineV.ID = "v"
                    dimLineV.allowMouseOver = Not IsMBControled
                    dimLineV.allowEdit = Not IsMBControled

                    If heightOffsetRight IsNot Nothing Then
                        Dim h1 As Double = point.Y + hHit.H(Linear.m)
                        If heightOffsetRight.OffsetType = HeightOffsetType.Digit Then
                            h1 += marginText
                        End If
                        dimLineHeighOffsetRight.SetValue(heightOffsetRight.Bounds.Right, h1, heightOffsetRight.Bounds.Left, h1, "bx = ")
                    End If
                    If heightOffsetLeft IsNot Nothing Then
                        Dim h1 As Double = point.Y + hHit.H(Linear.m)
                        If heightOffsetLeft.OffsetType = HeightOffsetType.Digit Then
                            h1 += marginText
                        End If
                        dimLineHeighOffsetLeft.SetValue(heightOffsetLeft.Bounds.Right, h1, heightOffsetLeft.Bounds.Left, h1, "bx = ")
                    End If
                    dimLineL.allowMouseOver = Not IsMBControled
                    dimLineL.allowEdit = Not IsMBControled
                    dimLineL.LeftOpen = True
                    ' In y sections the hit gap dimension sits left of the slab start. Case3 adds
                    ' a second gap at the right end and opens the L line there as well.
                    dimLineHitLeft.SetValue(slab.Point(0).X - elementWidth, point.Y - 0.2, slab.Point(0).X, point.Y - 0.2, "", vp_Dimensional_Line.DL_TextAlign.left)
                    If geoCase.Equals("Case3") Then
                        dimLineL.RightOpen = True
                        dimLineHitRight.SetValue(slab.Point(1).X, point.Y - 0.2, slab.Point(1).X + elementWidth, point.Y - 0.2, "", vp_Dimensional_Line.DL_TextAlign.center)
                    End If
            End Select
        End If
    End Sub
#End Region

#Region "HitRegion"
    ''' <summary>
    ''' Removes the old hit graphics first, because the setHitElement methods add new children
    ''' without removing previous ones. x sections fill the right side only. y sections fill both
    ''' sides in Case3, and only the left side in Case4 and Case5.
    ''' </summary>
    Private Sub ModifyElements()
        If TypeOf geoData Is Case2SlabGeometrie Then
            clearHitElements()
            Dim sumElement As IHitSumElements = Nothing
            Dim section As ILayingSection = Nothing
            If direction = ExtraLineLoad.DirectionType.x Then
                section = getSection()
                sumElement = getHitElement(section)
                setHitElementRight(sumElement)
            End If
            If direction = ExtraLineLoad.DirectionType.y Then
                If geoCase.Equals("Case3") Then
                    section = getSection()
                    sumElement = getHitElement(section)
                    setHitElementRight(sumElement)


                    section = getSection(False)
                    sumElement = getHitElement(section)
                    setHitElementLeft(sumElement)

                Else
                    If geoCase.Equals("Case4") OrElse geoCase.Equals("Case5") Then
                        ' Case4 and Case5 take their left element from different sides of the
                        ' laying sections: Case5 uses the right-side search and Case4 the
                        ' left-side search.
                        section = getSection(geoCase.Equals("Case5"))
                        sumElement = getHitElement(section)
                        setHitElementLeft(sumElement)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Switches both walls and the slab to their "HIT_VT_Element" form when the chosen hit
    ''' element's MainType is "VT". wallLeft is only ever set in y sections, so this does nothing in
    ''' x sections. The right wall is then placed against the rebuilt slab, 9 mm inside the usual
    ''' elementWidth gap.
    ''' </summary>
    Private Sub ModifyGraphicsForVTElement()
        If TypeOf geoData Is Case2SlabGeometrie Then
            Dim sumElement As IHitSumElements = Nothing
            Dim section As ILayingSection = Nothing
            If geoCase.Equals("Case3") Then
                section = getSection()
                sumElement = getHitElement(section)

            ElseIf geoCase.Equals("Case4") OrElse geoCase.Equals("Case5") Then
                section = getSection(geoCase.Equals("Case5"))
                sumElement = getHitElement(section)

            End If
            If sumElement IsNot Nothing AndAlso sumElement.MainType = "VT" AndAlso wallRight IsNot Nothing AndAlso wallLeft IsNot Nothing Then
                wallRight.Modify("HIT_VT_Element")
                wallLeft.Modify("HIT_VT_Element")
                wallLeft.MoveToPoint(point.X, point.Y)

                ModifySlab("HIT_VT_Element")
                wallRight.MoveToPoint(slab.Point(1).X + elementWidth - Linear.Convert(9, Linear.mm, Linear.m), slab.Point(1).Y)
            End If
        End If
    End Sub

    ''' <summary>
    ''' With a graphic, the element is scaled by 0.001, mirrored about the origin and moved so that
    ''' its reference point lies half an elementWidth before the slab start, at height V; VT
    ''' elements shift 9 mm towards the slab. Without a graphic, a dummy rectangle elementWidth wide
    ''' and hHIT high, starting V above the slab bottom, is drawn left of the slab. Example:
    ''' elementWidth 0.08, V 0.05, hHIT 0.16 gives x from edge - 0.08 to the edge and y from 0.05 to
    ''' 0.21.
    ''' </summary>
    Private Sub setHitElementLeft(ByRef sumElement As IHitSumElements)
        Dim graphicElement As IGraphicElement = GetGraphicElement(sumElement)
        Dim movePoint As vp_Point = Nothing

        If graphicElement IsNot Nothing AndAlso sumElement IsNot Nothing Then
            Collection.Remove(hitDummyLeft)
            hitDummyLeft = Nothing
            movePoint = New vp_Point(slab.Point(0).X - (elementWidth / 2), slab.Point(0).Y + hHit.V(Linear.m))
            If sumElement.MainType = "VT" Then
                movePoint.X += Linear.Convert(9, Linear.mm, Linear.m)
            End If
            hitElementLeft = New DetailGraphicElementCut(m_serviceContainer, graphicElement, Viewport)
            hitElementLeft.Scaling(0.001, 0.001)
            hitElementLeft.Mirror(New vp_Point, 90)
            Add(hitElementLeft)
            hitElementLeft.Move(movePoint.X, movePoint.Y)
        Else
            Collection.Remove(hitElementLeft)
            hitElementLeft = Nothing
            movePoint = New vp_Point(slab.Point(0).X, slab.Point(0).Y)
            hitDummyLeft = New vp_Polygon(Viewport)
            hitDummyLeft.CreatePoints(4)
            Add(hitDummyLeft)
            hitDummyLeft.SetPoint(0, 0, hHit.V(Linear.m))
            hitDummyLeft.SetPointDelta(1, -elementWidth, 0)
            hitDummyLeft.SetPointDelta(2, 0, hHit.hHIT(Linear.m))
            hitDummyLeft.SetPointDelta(3, elementWidth, 0)
            hitDummyLeft.Move(movePoint.X, movePoint.Y)
        End If
    End Sub

    ''' <summary>
    ''' Mirror image of setHitElementLeft at the slab's right end. The element graphic is not
    ''' mirrored here, the dummy extends to the right, and VT elements shift 9 mm back towards the
    ''' slab.
    ''' </summary>
    Private Sub setHitElementRight(ByRef sumElement As IHitSumElements)
        Dim graphicElement As IGraphicElement = GetGraphicElement(sumElement)
        Dim movePoint As vp_Point = Nothing

        If graphicElement IsNot Nothing AndAlso sumElement IsNot Nothing Then
            Collection.Remove(hitDummyRight)
            hitDummyRight = Nothing
            movePoint = New vp_Point(slab.Point(1).X + (elementWidth / 2), slab.Point(1).Y + hHit.V(Linear.m))
            If sumElement.MainType = "VT" Then
                movePoint.X -= Linear.Convert(9, Linear.mm, Linear.m)
            End If
            hitElementRight = New DetailGraphicElementCut(m_serviceContainer, graphicElement, Viewport)
            hitElementRight.Scaling(0.001, 0.001)
            Add(hitElementRight)
            hitElementRight.Move(movePoint.X, movePoint.Y)
        Else
            Collection.Remove(hitElementRight)
            hitElementRight = Nothing
            movePoint = New vp_Point(slab.Point(1).X, slab.Point(1).Y)
            hitDummyRight = New vp_Polygon(Viewport)
            hitDummyRight.CreatePoints(4)
            Add(hitDummyRight)
            hitDummyRight.SetPoint(0, 0, hHit.V(Linear.m))
            hitDummyRight.SetPointDelta(1, elementWidth, 0)
            hitDummyRight.SetPointDelta(2, 0, hHit.hHIT(Linear.m))
            hitDummyRight.SetPointDelta(3, -elementWidth, 0)
            hitDummyRight.Move(movePoint.X, movePoint.Y)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Keeps the nose polygon in step with the nose geometry. It reuses or creates the polygon with
    ''' four points, or removes it when no NoseGeometry component exists, and then rebuilds the
    ''' colour bindings so that they cover the current nose.
    ''' </summary>
    Private Sub setNose()
        noseGeo = pos.Geometry.GetComponent(Of NoseGeometry)
        If noseGeo IsNot Nothing Then
            If nose Is Nothing Then nose = New vp_Polygon
            nose.CreatePoints(4)
            Add(nose)
        Else
            If nose IsNot Nothing Then
                Collection.Remove(nose)
                nose = Nothing
            End If
        End If
        setColorsAndBindings()
    End Sub

    ''' <summary>
    ''' Resets the slab to a plain four-point rectangle, undoing any VT outline, and re-initialises
    ''' both walls so they return to their normal form before being placed again. It does nothing
    ''' when no slab exists.
    ''' </summary>
    Public Sub calculation_Cleared(sender As System.Object, e As System.EventArgs)
        If slab Is Nothing Then Exit Sub
        slab.Clear()
        slab.CreatePoints(4)
        ModifySlab()
        If wallLeft IsNot Nothing Then
            wallLeft.Init(pos)
        End If
        If wallRight IsNot Nothing Then
            wallRight.Init(pos)
        End If
        ModifyWall()
        ModifyElements()
    End Sub
    ''' <summary>
    ''' Runs the VT layout first, so that ModifyElements then places the hit elements against the
    ''' possibly rebuilt slab.
    ''' </summary>
    Public Sub calculation_Calculated(sender As System.Object, e As System.EventArgs)
        ModifyGraphicsForVTElement()
        ModifyElements()
    End Sub

    ''' <summary>
    ''' Picks a laying section from hitSelection; the result is Nothing when the list is missing or
    ''' no section qualifies. In x sections it considers directions "x" and "ECK". A section
    ''' qualifies when its StartPoint.X is no more than the current limit (starting at B in mm) and
    ''' it is either the first match or lies beyond B/2; each match lowers the limit. Example with B
    ''' = 4000: X values 3000 then 2500 then 1000 give 3000, then 2500, and 1000 is rejected.
    ''' </summary>
    Private Function getSection(Optional ByVal right As Boolean = True) As ILayingSection
        Dim resultSection As ILayingSection = Nothing
        If TypeOf geoData Is Case2SlabGeometrie Then
            Dim case2Geo As Case2SlabGeometrie = CType(geoData, Case2SlabGeometrie)
            Select Case direction
                Case ExtraLineLoad.DirectionType.x
                    Dim myDistanceToEdge As Double = case2Geo.B(Linear.mm)
                    Dim xd As Double = case2Geo.B(Linear.mm) / 2
                    Dim yd As Double = case2Geo.L(Linear.mm) / 2


                    If hitSelection.LayingSelectionList IsNot Nothing Then
                        For i As Integer = 0 To hitSelection.LayingSelectionList.Count - 1
                            Dim testSection As ILayingSection = hitSelection.LayingSelectionList.Item(i)
                            If testSection.Direction = "x" OrElse testSection.Direction.ToUpper = "ECK" Then
                                Dim actXPos As Double = testSection.StartPoint.X
                                If (actXPos <= myDistanceToEdge) Then
                                    If resultSection Is Nothing OrElse actXPos > xd Then
                                        myDistanceToEdge = actXPos
                                        resultSection = testSection
                                    End If
                                End If

                            End If
                        Next
                    End If

                Case ExtraLineLoad.DirectionType.y
                    Dim k As Double = case2Geo.B(Linear.mm)
                    Dim myDistanceToEdge As Double = case2Geo.L(Linear.mm)
                    Dim xd As Double = case2Geo.B(Linear.mm) / 2
                    Dim yd As Double = case2Geo.L(Linear.mm) / 2

                    If hitSelection.LayingSelectionList IsNot Nothing Then
                        For i As Integer = 0 To hitSelection.LayingSelectionList.Count - 1
                            Dim testSection As ILayingSection = hitSelection.LayingSelectionList.Item(i)
                            ' In y sections, sections running Y, -Y or ECK are compared by their
                            ' length EndY - StartY against a limit starting at L. A match must be
                            ' either the first found or longer than L/2, and it must lie on the
                            ' requested side of B/2, judged by EndPoint.X.
                            If testSection.Direction.ToUpper() = "Y" OrElse testSection.Direction.ToUpper() = "-Y" OrElse testSection.Direction.ToUpper = "ECK" Then
                                Dim actYLength As Double = testSection.EndPoint.Y - testSection.StartPoint.Y
                                Dim actYPos As Double = testSection.EndPoint.X
                                ' right = True keeps sections ending beyond B/2, and False keeps
                                ' those ending before it.
                                Dim YCheck As Boolean = IIf(right, actYPos > xd, actYPos < xd)

                                If actYLength <= myDistanceToEdge Then
                                    If resultSection Is Nothing OrElse actYLength > yd Then
                                        If YCheck = True Then
                                            myDistanceToEdge = actYLength
                                            resultSection = testSection
                                        End If
                                    End If
                                End If

                            End If
                        Next
                    End If
            End Select
        End If
        Return resultSection
    End Function

    ''' <summary>
    ''' Picks a sum element from the section, skipping types FK, HT and TA in any letter case, and
    ''' returns Nothing when the section or its list is missing. x sections compare element Length
    ''' and accept the first match, then shorter-or-equal ones below B/2. y sections compare h and
    ''' accept the first match, then shorter-or-equal ones above L/2. Example x with B = 4000:
    ''' lengths 1000 then 800 give 1000, then 800.
    ''' </summary>
    Private Function getHitElement(ByRef section As ILayingSection) As IHitSumElements
        Dim resultElement As IHitSumElements = Nothing
        If TypeOf geoData Is Case2SlabGeometrie AndAlso section IsNot Nothing Then
            Dim case2Geo As Case2SlabGeometrie = CType(geoData, Case2SlabGeometrie)
            Select Case direction
                Case ExtraLineLoad.DirectionType.x

                    Dim myDistanceToEdge As Double = case2Geo.B(Linear.mm)
                    Dim zero As Double = case2Geo.B(Linear.mm) / 2
                    Dim halfL As Double = case2Geo.L(Linear.mm) / 2
                    If section.SumElementList IsNot Nothing Then
                        Dim summe As Double = section.StartPoint.X
                        For k As Integer = 0 To section.SumElementList.Count - 1
                            Dim testElement As IHitSumElements = section.SumElementList.Item(k)
                            Dim summe2 As Double = summe + testElement.Length
                            Dim actXLength As Double = summe2 - summe
                            summe = summe2
                            ' The running sum summe only moves the position along the section;
                            ' actXLength always equals the element's Length.
                            If testElement.MainType.ToUpper <> "FK" And testElement.MainType.ToUpper <> "HT" And testElement.MainType.ToUpper <> "TA" Then

                                If actXLength <= myDistanceToEdge Then
                                    If resultElement Is Nothing OrElse actXLength < zero Then
                                        myDistanceToEdge = actXLength
                                        resultElement = testElement
                                    End If
                                End If
                            End If
                        Next
                    End If

                Case ExtraLineLoad.DirectionType.y
                    Dim myDistanceToEdge As Double = case2Geo.L(Linear.mm)
                    Dim zero As Double = case2Geo.B(Linear.mm) / 2
                    Dim halfL As Double = case2Geo.L(Linear.mm) / 2

                    If section.SumElementList IsNot Nothing Then
                        Dim summe As Double = section.StartPoint.Y
                        For k As Integer = 0 To section.SumElementList.Count - 1
                            Dim testElement As IHitSumElements = section.SumElementList.Item(k)
                            If testElement.MainType.ToUpper <> "FK" And testElement.MainType.ToUpper <> "HT" And testElement.MainType.ToUpper <> "TA" Then
                                Dim summe2 As Double = summe + testElement.h
                                Dim actYLength As Double = summe2 - summe
                                summe = summe2

                                If actYLength <= myDistanceToEdge Then
                                    If resultElement Is Nothing OrElse actYLength > halfL Then
                                        myDistanceToEdge = actYLength
                                        resultElement = testElement
                                    End If
                                End If
                            End If
                        Next
                    End If
            End Select
        End If
        Return resultElement
    End Function

    ''' <summary>
    ''' Looks up the drawable for a sum element in the IHitGraphicDataBase service. It returns
    ''' Nothing for a Nothing element or a missing service, and callers then draw a dummy rectangle
    ''' instead.
    ''' </summary>
    Public Function GetGraphicElement(element As IHitSumElements) As IGraphicElement
        If element Is Nothing Then
            Return Nothing
        End If

        Dim aGraphicDB As HIT.Data.Graphic.IHitGraphicDataBase = m_serviceContainer.GetService(Of HIT.Data.Graphic.IHitGraphicDataBase)()


        If aGraphicDB Is Nothing Then
            Return Nothing
        End If

        Dim result As IGraphicElement = aGraphicDB.GetGraphicElement(element)

        If result IsNot Nothing Then
            Dim g As New DetailGraphicElement(m_serviceContainer, result, Viewport)
        End If


        Return result
    End Function

    ''' <summary>
    ''' Removes every hit graphic and dummy and clears its field, so the next ModifyElements starts
    ''' with no hit children on either side.
    ''' </summary>
    Private Sub clearHitElements()
        If hitElementLeft IsNot Nothing Then
            Collection.Remove(hitElementLeft)
            hitElementLeft = Nothing
        End If
        If hitElementRight IsNot Nothing Then
            Collection.Remove(hitElementRight)
            hitElementRight = Nothing
        End If
        If hitDummyLeft IsNot Nothing Then
            Collection.Remove(hitDummyLeft)
            hitDummyLeft = Nothing
        End If
        If hitDummyRight IsNot Nothing Then
            Collection.Remove(hitDummyRight)
            hitDummyRight = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Moving to the current point is a no-op. Otherwise the point is stored and the full layout is
    ''' re-run in the same order as in CreateNewGraphic, including the caption.
    ''' </summary>
    Public Overrides Sub MoveTo(x As Double, y As Double)
        If x = point.X AndAlso y = point.Y Then
            Exit Sub
        End If

        point.X = x
        point.Y = y
        ModifyGraphic()
        ModifyElements()
        ModifyLines()
        If description IsNot Nothing Then description.MoveTo(point.X, (loads.Bounds.Y + loads.Bounds.Height) + marginText)
        SetBounds()
    End Sub

    Protected Overrides Sub SetBounds()
        MyBase.SetBounds()
    End Sub
    ''' <summary>
    ''' Detaching the handlers stops Cleared and Calculated from relaying out a freed graphic.
    ''' </summary>
    Public Overrides Sub FreeObject()
        MyBase.FreeObject()
        If calculation IsNot Nothing Then
            RemoveHandler calculation.Cleared, AddressOf calculation_Cleared
            RemoveHandler calculation.Calculated, AddressOf calculation_Calculated
        End If
    End Sub

    Private Sub SetInsulationWidth()
        ' The width is reset on every call, so switching away from SP, or to a design code not in
        ' the list, returns to 0.08. Only the listed HIT2 design codes combined with the SP
        ' insulating width give 0.12.
        elementWidth = 0.08
        If (pos.GeneralStatements.DesignCode = "DIN 1045-1 HIT2" Or
        pos.GeneralStatements.DesignCode = "SIA 262 HIT2" Or
        pos.GeneralStatements.DesignCode = "CZ HIT2" Or
        pos.GeneralStatements.DesignCode = "CZ EC2 HIT2" Or
        pos.GeneralStatements.DesignCode = "EC2 CZ HIT2" Or
        pos.GeneralStatements.DesignCode = "BS HIT2" Or
        pos.GeneralStatements.DesignCode = "PL HIT2" Or
        pos.GeneralStatements.DesignCode = "A HIT2" Or
        pos.GeneralStatements.DesignCode = "NL HIT2" Or
        pos.GeneralStatements.DesignCode = "SWE HIT2" Or
        pos.GeneralStatements.DesignCode = "SWE EC2 HIT2" Or
        pos.GeneralStatements.DesignCode = "ETA HIT2" Or
        pos.GeneralStatements.DesignCode = "US HIT2" Or
        pos.GeneralStatements.DesignCode = "BEL HIT2") And
        pos.GeneralStatements.InsulatingWidth = EInsulatingWidth.SP Then
            elementWidth = 0.12
        End If
    End Sub

    ''' <summary>
    ''' Each non-Nothing child first gets the proxy's current colour, and then a one-way binding
    ''' from the proxy property to the child property. The nose uses the dimension line colour.
    ''' Without a ColorProxyController service, the old bindings are still cleared and no new ones
    ''' are made.
    ''' </summary>
    Private Sub setColorsAndBindings()
        Dim colorProxy As ColorProxyController = m_serviceContainer.GetService(Of ColorProxyController)()
        m_bindings.ForEach(Sub(b) b.Dispose())
        m_bindings.Clear()
        If Not Object.ReferenceEquals(colorProxy, Nothing) Then
            If Not Object.ReferenceEquals(slab, Nothing) Then
                slab.FillColor = colorProxy.SlabColor
                m_bindings.Add(LambdaBinding.BindOneWay(Function() colorProxy.SlabColor, Function() slab.FillColor))
            End If
            If Not Object.ReferenceEquals(dimLineL, Nothing) Then
                dimLineL.LineColor = colorProxy.DimensionLineColor
                m_bindings.Add(LambdaBinding.BindOneWay(Function() colorProxy.DimensionLineColor, Function() dimLineL.LineColor))
            End If
            If Not Object.ReferenceEquals(dimLineV, Nothing) Then
                dimLineV.LineColor = colorProxy.DimensionLineColor
                m_bindings.Add(LambdaBinding.BindOneWay(Function() colorProxy.DimensionLineColor, Function() dimLineV.LineColor))
            End If
            If Not Object.ReferenceEquals(dimLineH, Nothing) Then
                dimLineH.LineColor = colorProxy.DimensionLineColor
                m_bindings.Add(LambdaBinding.BindOneWay(Function() colorProxy.DimensionLineColor, Function() dimLineH.LineColor))
            End If
            If Not Object.ReferenceEquals(dimLineHitRight, Nothing) Then
                dimLineHitRight.LineColor = colorProxy.DimensionLineColor
                m_bindings.Add(LambdaBinding.BindOneWay(Function() colorProxy.DimensionLineColor, Function() dimLineHitRight.LineColor))
            End If
            If Not Object.ReferenceEquals(dimLineLSt, Nothing) Then
                dimLineLSt.LineColor = colorProxy.DimensionLineColor
                m_bindings.Add(LambdaBinding.BindOneWay(Function() colorProxy.DimensionLineColor, Function() dimLineLSt.LineColor))
            End If
            If Not Object.ReferenceEquals(dimLineHitLeft, Nothing) Then
                dimLineHitLeft.LineColor = colorProxy.DimensionLineColor
                m_bindings.Add(LambdaBinding.BindOneWay(Function() colorProxy.DimensionLineColor, Function() dimLineHitLeft.LineColor))
            End If

            If Not Object.ReferenceEquals(nose, Nothing) Then
                nose.LineColor = colorProxy.DimensionLineColor
                m_bindings.Add(LambdaBinding.BindOneWay(Function() colorProxy.DimensionLineColor, Function() nose.LineColor))
            End If

        End If
    End Sub

End Class
