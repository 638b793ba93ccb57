' Builds the ordered list of laying sections for a slab whose bearings run along an x edge at y =
' Lky and a y edge at x = B − Lkx, the two meeting at an inner corner. GetLayingSelectionList
' reads the view model into the shared Pos and Geo fields. It then takes one of two branches: a
' one-piece bearing gets one continuous run per direction plus corner and edge-infill sections,
' and a multi-piece bearing gets one section per supported part plus gap infills. Each bearing
' section is tied to a FEM bearing from the singleton bearing list, picked by position or by a
' running index. The X and Y transport-anchor overrides later slot anchor sections into the same
' list ahead of the first later section in their direction.
Imports System.Drawing
Imports SellaVia
Imports SellaVia.Common
Imports HIT.Contract
Imports SellaVia.FEM
Imports SellaVia.Measurement
Imports HIT.Project
Imports SellaVia.Services
Imports FentaVan.Extensions

''' <summary>
''' Selection for the inner-corner slab layout. All coordinates handed to LayingSection are in
''' millimetres, while FEM node coordinates are in metres and are scaled by 1000.
''' </summary>
Public Class Case5HIT2Selection
    Inherits CaseHIT2SelectionBase
    Implements ICaseSelection

    ''' <summary>
    ''' Minimum length in mm. Gap infill sections are only created when longer than this, and edge
    ''' infills need more than this.
    ''' </summary>
    Private Const INFILL_MIN_LENGTH As Double = 40

    Private ReadOnly _serviceContainer As IServiceProvider = m_ServiceProvider ' set after MyBase.New
    Public Sub New(serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub
    ''' <summary>
    ''' Pos and Geo are set only by GetLayingSelectionList. InfillCornerLength and every generator
    ''' dereference them, so none of these may run before that call.
    ''' </summary>
    Dim Pos As HitPosition
    Dim Geo As Case5SlabGeometrie

    ''' <summary>
    ''' Yields 50 mm only when both infill flags are set, otherwise 0. The value trims the x run and
    ''' shifts the y run so a corner infill fits between them.
    ''' </summary>
    Public ReadOnly Property InfillCornerLength As Double
        Get
            Return IIf(Pos.GeneralStatements.ArrangeInfillsBetweenBearings AndAlso
                       Pos.GeneralStatements.UseEdgeInfills, 50, 0)
        End Get
    End Property

    Public Function GetLayingSelectionList() As System.Collections.Generic.List(Of HIT.Contract.ILayingSection) Implements ICaseSelection.GetLayingSelectionList
        ' With no FEM bearings there is nothing to tie strategies to, so the caller gets Nothing
        ' instead of an empty list.
        If (Not (FemBearingList.GetInstance.Bearing.Count >= 1)) Then
            Return Nothing
        End If

        ' Transport-anchor elements are prepared before the section list is reset and filled.
        CreateTAElements()
        Me.m_LayingSelectionList = New System.Collections.Generic.List(Of ILayingSection)

        Dim ctrl = ServiceContainerExtensions.GetService(Of IViewController)(Me._serviceContainer)
        Pos = ctrl.Model
        Geo = Pos.Geometry.GetComponent(Of Case5SlabGeometrie)()
        ' The bearing component must be a HitBearingCase5 for this assignment, and its Piece value
        ' picks the generator below.
        Dim BearingData As HitBearingCase5 = Pos.Bearing.GetComponent(Of HitBearingBase)()

        If BearingData.Piece = BearingPieceType.OnePiece Then
            Return GenerateOnePieceBearing(BearingData)
        Else
            Return GenerateMultiPieceBearing(BearingData)
        End If

    End Function

    Public Function GetPreCamber() As Double Implements ICaseSelection.GetPreCamber
        Return 0
    End Function

    ''' <summary>
    ''' Lays the one-piece layout in this order: the x run, the y run, the x corner, the y corner,
    ''' and optionally an "ECK" edge infill. The x run is tied to FEM bearing 0, the y run to FEM
    ''' bearing 1, and both corner strategies take both bearings.
    ''' </summary>
    Protected Function GenerateOnePieceBearing(ByVal BearingData As HitBearingCase5) As System.Collections.Generic.List(Of HIT.Contract.ILayingSection)
        Me.m_LayingSelectionList = New System.Collections.Generic.List(Of ILayingSection)
        Dim eds As Single = BearingData.EdgeElementLength(Measurement.Linear.mm)
        Dim pl As Single = Pos.GeneralStatements.InsulatingWidth
        Dim lss As ILayingSectionStrategy = Nothing
        Dim ll As LayingSection = Nothing
        Dim el As StartEndValue
        Dim reg As New List(Of String)
        Dim gfs As GeoFEMSynchronization = Nothing
        Dim xEnd As Single
        ' The x run ends short of the inner corner by the insulating width, edge element length
        ' and corner infill length. Example: B=5000, Lkx=1000, pl=80, eds=300, infill 50 gives
        ' xEnd=3570.
        xEnd = Geo.B(Measurement.Linear.mm) - Geo.Lkx(Measurement.Linear.mm) - pl - eds - InfillCornerLength
        ' parallel to x
        ' Stärke Elementhöhe darf nicht negativ sein
        If xEnd > 0 Then
            ll = New LayingSection(_serviceContainer, "x", New System.Drawing.PointF(BearingData.NotchStart(Measurement.Linear.mm), Geo.Lky(Measurement.Linear.mm)),
                                           New System.Drawing.PointF(xEnd, Geo.Lky(Measurement.Linear.mm)))
            el = New StartEndValue(ll.SubLayingSectionList(0).xStart, ll.SubLayingSectionList(0).xEnd)
            gfs = New GeoFEMSynchronization(el)
            ' These patterns are handed to the strategy over strings of E and F. The first allows
            ' an optional F and then a single E. The second allows any run of E optionally bounded
            ' by F. The third allows E with optional F between, ending in E.
            reg.Add("^F?E\z")
            reg.Add("^F?E*F?\z")
            reg.Add("^(EF?)*E\z")

            If UseXElements() Then
                ' The strategy's interval is measured from the run start, so it spans 0 to the run
                ' length xEnd − NotchStart.
                lss = New FemHIT2AbsMaxIntervalMVLayingSectionStrategy(_serviceContainer, FemBearingList.GetInstance.Bearing(0), gfs, 0, xEnd - BearingData.NotchStart(Measurement.Linear.mm), reg)
            Else
                lss = New FemHIT2AbsMaxIntervalMVPartialElementArrangementLayingSectionStrategy(_serviceContainer, FemBearingList.GetInstance.Bearing(0), gfs, 0, xEnd - BearingData.NotchStart(Measurement.Linear.mm), reg, True, False, ll, True)
            End If

            ' Height offset and concrete cover for the x run come from the x-parallel offset
            ' settings and Geo.nomC.
            lss.BearingProperties = New BearingProperties(BearingData.HeightOffsetParallelToX.OffsetType, BearingData.HeightOffsetParallelToX.Width(Measurement.Linear.mm), Geo.nomC(Measurement.Linear.mm))
            ll.SubLayingSectionList(0).LayingStrategyList.Add(lss)
            ll.Start()
            Me.m_LayingSelectionList.Add(ll)
        End If
        Dim yEnd As Single
        ' Example: L=4000, Lky=1000, pl=80, eds=300, NotchEnd=200, infill 50 gives yEnd=2370. The
        ' section then runs from y=1430 to y=3800, which leaves NotchEnd free before L.
        yEnd = Geo.L(Measurement.Linear.mm) - Geo.Lky(Measurement.Linear.mm) - pl - eds - BearingData.NotchEnd(Measurement.Linear.mm) - InfillCornerLength
        If yEnd > 0 Then

            ll = New LayingSection(_serviceContainer, "y", New System.Drawing.PointF(Geo.B(Measurement.Linear.mm) - Geo.Lkx(Measurement.Linear.mm), Geo.Lky(Measurement.Linear.mm) + pl + eds + InfillCornerLength),
                                           New System.Drawing.PointF(Geo.B(Measurement.Linear.mm) - Geo.Lkx(Measurement.Linear.mm), Geo.Lky(Measurement.Linear.mm) + yEnd + pl + eds + InfillCornerLength))
            Dim fe As FiniteElemente = FiniteElemente.GetInstance
            lss = Nothing
            el = New StartEndValue(ll.SubLayingSectionList(0).xStart, ll.SubLayingSectionList(0).xEnd)
            gfs = New GeoFEMSynchronization(el)
            ' The list is reused, so it is cleared first to keep the x patterns out of the y
            ' strategy. The first y pattern mirrors the x one, with E first and then an optional
            ' F.
            reg.Clear()
            reg.Add("^EF?\z")
            reg.Add("^F?E*F?\z")
            reg.Add("^(EF?)*E\z")

            If UseXElements() Then
                ' Unlike the x run, this interval starts at eds + infill length and ends at yEnd.
                lss = New FemHIT2AbsMaxIntervalMVLayingSectionStrategy(_serviceContainer, FemBearingList.GetInstance.Bearing(1), gfs, eds + InfillCornerLength, yEnd, reg)
            Else
                lss = New FemHIT2AbsMaxIntervalMVPartialElementArrangementLayingSectionStrategy(_serviceContainer, FemBearingList.GetInstance.Bearing(1), gfs, eds + InfillCornerLength, yEnd, reg, False, True, ll, False)
            End If

            ' The y run takes its cover from Geo.nomCy instead of Geo.nomC.
            lss.BearingProperties = New BearingProperties(BearingData.HeightOffsetParallelToY.OffsetType, BearingData.HeightOffsetParallelToY.Width(Measurement.Linear.mm), Geo.nomCy(Measurement.Linear.mm))
            ll.SubLayingSectionList(0).LayingStrategyList.Add(lss)
            ll.Start()
            Me.m_LayingSelectionList.Add(ll)

        End If

        ' working Corners
        ll = New LayingSection(_serviceContainer, "x", New System.Drawing.PointF(xEnd, Geo.Lky(Measurement.Linear.mm)),
                                   New System.Drawing.PointF(Geo.B(Measurement.Linear.mm) - Geo.Lkx(Measurement.Linear.mm) - pl - InfillCornerLength, Geo.Lky(Measurement.Linear.mm)))
        ' The x corner spans from xEnd to the corner less pl and infill, which is eds long in the
        ' example above (3570 to 3870). Its FEM range is stretched by the infill length so the
        ' corner zone is included.
        gfs = New GeoFEMSynchronization(New StartEndValue(ll.SubLayingSectionList(0).xStart, ll.SubLayingSectionList(0).xEnd + InfillCornerLength))
        ' The corner strategy sees both FEM bearings, so FEM bearing index 1 must exist for this
        ' branch.
        lss = New FemHIT2CornerLayingSectionStrategy(_serviceContainer, FemBearingList.GetInstance.Bearing(0), FemBearingList.GetInstance.Bearing(1), gfs, 35)
        ' The corner cover is fixed at 50 rather than taken from Geo.nomC.
        lss.BearingProperties = New BearingProperties(BearingData.HeightOffsetParallelToX.OffsetType, BearingData.HeightOffsetParallelToX.Width(Measurement.Linear.mm), 50)
        ll.SubLayingSectionList(0).LayingStrategyList.Add(lss)
        ll.Start()
        Me.m_LayingSelectionList.Add(ll)
        'bei CASE3 und CASE5
        ll = New LayingSection(_serviceContainer, "y", New System.Drawing.PointF(Geo.B(Measurement.Linear.mm) - Geo.Lkx(Measurement.Linear.mm), Geo.Lky(Measurement.Linear.mm) + pl + InfillCornerLength),
                                   New System.Drawing.PointF(Geo.B(Measurement.Linear.mm) - Geo.Lkx(Measurement.Linear.mm), Geo.Lky(Measurement.Linear.mm) + pl + eds + InfillCornerLength))
        ' The y corner is stretched backwards by the infill length, mirroring the forward stretch
        ' on the x corner.
        gfs = New GeoFEMSynchronization(New StartEndValue(ll.SubLayingSectionList(0).xStart - InfillCornerLength, ll.SubLayingSectionList(0).xEnd))
        lss = New FemHIT2CornerLayingSectionStrategy(_serviceContainer, FemBearingList.GetInstance.Bearing(0), FemBearingList.GetInstance.Bearing(1), gfs, 50)
        lss.BearingProperties = New BearingProperties(BearingData.HeightOffsetParallelToY.OffsetType, BearingData.HeightOffsetParallelToY.Width(Measurement.Linear.mm), 50)
        ll.SubLayingSectionList(0).LayingStrategyList.Add(lss)
        ll.Start()
        Me.m_LayingSelectionList.Add(ll)

        ' Infill portion at border of HIT2
        Dim InfillFromBorder As Double = pl + InfillCornerLength
        ' With both flags set, InfillCornerLength is 50, so this length test passes for any
        ' non-negative insulating width. Example: pl=80 places the ECK section from x=3870 to
        ' x=4000.
        If Pos.GeneralStatements.ArrangeInfillsBetweenBearings AndAlso
        Pos.GeneralStatements.UseEdgeInfills AndAlso
        InfillFromBorder > INFILL_MIN_LENGTH Then
            ' working Corners
            ll = New LayingSection(_serviceContainer, "ECK", New System.Drawing.PointF(Geo.B(Measurement.Linear.mm) - Geo.Lkx(Measurement.Linear.mm) - InfillFromBorder, Geo.Lky(Measurement.Linear.mm)),
                                            New System.Drawing.PointF(Geo.B(Measurement.Linear.mm) - Geo.Lkx(Measurement.Linear.mm), Geo.Lky(Measurement.Linear.mm)))
            ' infill lay-laying-section and strategy
            Dim InFillestrategy As New InFillsCornerHIT2Strategy(_serviceContainer, InfillFromBorder)
            ll.SubLayingSectionList(0).LayingStrategyList.Add(InFillestrategy)
            ll.Start()
            Me.m_LayingSelectionList.Add(ll)
        End If

        Return Me.m_LayingSelectionList
    End Function

    ''' <summary>
    ''' The order matters here. X sections are added first, then Y sections, and the infill pass
    ''' reads that list to find the gaps. Transport-anchor sections are added last, so they can be
    ''' inserted relative to the bearing sections.
    ''' </summary>
    Protected Function GenerateMultiPieceBearing(ByVal BearingData As HitBearingCase5) As System.Collections.Generic.List(Of HIT.Contract.ILayingSection)
        Me.m_LayingSelectionList = New System.Collections.Generic.List(Of ILayingSection)

        ' The index starts at −1 so the first supported part takes FEM bearing 0. It is passed
        ' ByRef, so Y parts continue numbering after the X parts. This assumes the FEM list holds
        ' x bearings before y bearings.
        Dim lastBearingIndex = -1

        Dim XBearingLayingSections = GenerateMultiPieceBearingX(BearingData, lastBearingIndex)
        Me.m_LayingSelectionList.AddRange(XBearingLayingSections)

        Dim YBearingLayingSections = GenerateMultiPieceBearingY(BearingData, lastBearingIndex)
        Me.m_LayingSelectionList.AddRange(YBearingLayingSections)

        Dim XYLayingInfillSectionsList = GenerateMultiPieceBearingInfills(Me.m_LayingSelectionList)
        Me.m_LayingSelectionList.AddRange(XYLayingInfillSectionsList)


        CreateTALayingSections()
        Return Me.m_LayingSelectionList
    End Function

    ''' <summary>
    ''' Creates one x section per supported part. Each section spans the FEM bearing's node X
    ''' coordinates converted from m to mm, at y = Lky.
    ''' </summary>
    Protected Function GenerateMultiPieceBearingX(ByVal BearingData As HitBearingCase5, ByRef bearingIndex As Integer) As IList(Of ILayingSection)
        Dim layingSections = New List(Of ILayingSection)

        Dim PlWidth As Double = Pos.GeneralStatements.InsulatingWidth
        Dim CornerWidth As Double = PlWidth
        For BPartIndex = 0 To BearingData.XBearingParts.Count - 1
            'Die Lagerteile als Linien darstellen, nur horizonale
            If Not BearingData.XBearingParts(BPartIndex).Support = SupportType.Unsupported Then
                ' Parts with SupportType.Unsupported consume no FEM bearing, so the index only moves
                ' for supported parts.
                bearingIndex += 1

                Dim Bearing As FemBearing = FemBearingList.GetInstance.Bearing(bearingIndex)
                Dim ls As New LayingSection(_serviceContainer, "x", New System.Drawing.PointF(Bearing.StartNode.X * 1000.0, Geo.Lky(Measurement.Linear.mm)),
                                               New System.Drawing.PointF(Bearing.EndNode.X * 1000.0, Geo.Lky(Measurement.Linear.mm)))
                Dim BearingStrategy As ILayingSectionStrategy = Nothing

                Dim gfs As New GeoFEMSynchronization(New StartEndValue(ls.SubLayingSectionList(0).xStart, ls.SubLayingSectionList(0).xEnd))
                ' The bearing length in m is compared in mm. For example, l=0.25 gives 250 mm, and
                ' a bearing no longer than the limit is treated as a point support.
                If Bearing.l * 1000.0 > HitSelection.maxLengthOfPointSupport Then
                    BearingStrategy = New FemHIT2AbsMaxMVLayingSectionStrategy(_serviceContainer, Bearing, gfs)
                Else
                    BearingStrategy = New FemHit2PointSupportStratgy(_serviceContainer, Bearing, gfs)
                End If
                ' Height offset and cover come from the part itself, not from global bearing
                ' settings.
                BearingStrategy.BearingProperties = New BearingProperties(
                    BearingData.XBearingParts(BPartIndex).HeightOffsetType,
                    BearingData.XBearingParts(BPartIndex).HeightOffsetWidth(Measurement.Linear.mm),
                    BearingData.XBearingParts(BPartIndex).ConcreteCover(Measurement.Linear.mm))
                ls.SubLayingSectionList(0).LayingStrategyList.Add(BearingStrategy)

                ls.Start()

                'Die Lagerteile als Linien darstellen, nur horizonale
                layingSections.Add(ls)

                Dim XEnd As Single = CSng(Bearing.EndNode.X * 1000.0)
            End If
        Next

        ' The list is returned read-only, and the caller only copies it into
        ' m_LayingSelectionList.
        Return layingSections.AsReadOnly()
    End Function

    ''' <summary>
    ''' Creates one y section per supported part along x = B − Lkx, continuing the bearing index
    ''' left by the X pass.
    ''' </summary>
    Protected Function GenerateMultiPieceBearingY(ByVal BearingData As HitBearingCase4, ByRef bearingIndex As Integer) As IList(Of ILayingSection)
        Dim layingSections = New List(Of ILayingSection)

        Dim PlWidth As Double = Pos.GeneralStatements.InsulatingWidth
        Dim CornerWidth As Double = PlWidth

        Dim fe As FiniteElemente = FiniteElemente.GetInstance()
        ' DeltaY is the gap between the Y of the node indexed by fe.nK and the slab length.
        ' Example: node Y 4.1 m and L=4000 gives DeltaY=100, so a bearing starting at 1.5 m maps
        ' to y=1400.
        Dim DeltaY = fe.Knoten(fe.nK).Y * 1000.0 - Geo.L(Measurement.Linear.mm)

        Dim YDepth = Geo.Lky(Measurement.Linear.mm)

        For BPartIndex = 0 To BearingData.YBearingParts.Count - 1
            'Die Lagerteile als Linien darstellen, nur horizonale
            If Not BearingData.YBearingParts(BPartIndex).Support = SupportType.Unsupported Then
                bearingIndex += 1

                Dim Bearing As FemBearing = FemBearingList.GetInstance.Bearing(bearingIndex)

                Dim ls As New LayingSection(_serviceContainer, "y", New System.Drawing.PointF(Geo.B(Measurement.Linear.mm) - Geo.Lkx(Measurement.Linear.mm), Bearing.StartNode.Y * 1000.0 - DeltaY),
                                               New System.Drawing.PointF(Geo.B(Measurement.Linear.mm) - Geo.Lkx(Measurement.Linear.mm), Bearing.EndNode.Y * 1000.0 - DeltaY))

                Dim BearingStrategy As ILayingSectionStrategy = Nothing

                ' The offset (0, DeltaY) is passed to the synchronization so the strategy can map
                ' section positions back onto FEM coordinates.
                Dim gfs As New GeoFEMSynchronization(New StartEndValue(ls.SubLayingSectionList(0).xStart, ls.SubLayingSectionList(0).xEnd), New System.Drawing.PointF(0, DeltaY))

                If Bearing.l * 1000.0 > HitSelection.maxLengthOfPointSupport Then
                    BearingStrategy = New FemHIT2AbsMaxMVLayingSectionStrategy(_serviceContainer, Bearing, gfs)
                Else
                    BearingStrategy = New FemHit2PointSupportStratgy(_serviceContainer, Bearing, gfs)
                End If
                BearingStrategy.BearingProperties = New BearingProperties(BearingData.YBearingParts(BPartIndex).HeightOffsetType,
                    BearingData.YBearingParts(BPartIndex).HeightOffsetWidth(Measurement.Linear.mm), BearingData.YBearingParts(BPartIndex).ConcreteCover(Measurement.Linear.mm))
                ls.SubLayingSectionList(0).LayingStrategyList.Add(BearingStrategy)
                ls.Start()

                'Die Lagerteile als Linien darstellen, nur horizonale
                layingSections.Add(ls)

                'Das Ende des Lagerteils
                Dim YEnd As Single = CSng(Bearing.EndNode.Y * 1000.0)
            End If
        Next

        Return layingSections.AsReadOnly()
    End Function

    ''' <summary>
    ''' Fills the gaps along each edge between bearing sections, and between them and the corner,
    ''' with infill sections. It assumes the x and y sections are in ascending position order,
    ''' because it pairs each section's end with the next one's start.
    ''' </summary>
    Protected Function GenerateMultiPieceBearingInfills(layingSections As IList(Of ILayingSection)) As IList(Of ILayingSection)
        Dim layingInfillSections = New List(Of ILayingSection)

        Dim PlWidth As Single = Pos.GeneralStatements.InsulatingWidth

        ' CornerRect starts at the inner corner (B − Lkx, Lky). It is Lkx + pl wide and pl + L −
        ' Lky high, and only its location and those sizes are used below.
        Dim CornerInfillSize = New SizeF(CSng(Geo.Lkx(Measurement.Linear.mm) + PlWidth), CSng(PlWidth + Geo.L(Measurement.Linear.mm) - Geo.Lky(Measurement.Linear.mm)))
        Dim CornerRect = New RectangleF(New System.Drawing.PointF(CSng(Geo.B(Measurement.Linear.mm) - Geo.Lkx(Measurement.Linear.mm)), CSng(Geo.Lky(Measurement.Linear.mm))), CornerInfillSize)

        Dim Xsections = layingSections.Where(Function(section) String.Equals(section.Direction, "x", StringComparison.InvariantCultureIgnoreCase)).ToList()
        Dim Ysections = layingSections.Where(Function(section) String.Equals(section.Direction, "y", StringComparison.InvariantCultureIgnoreCase)).ToList()

        ' Without ArrangeInfillsBetweenBearings, no infills are produced and an empty list is
        ' returned.
        If Pos.GeneralStatements.ArrangeInfillsBetweenBearings Then
            Dim CornerInfillMargin As SizeF
            Dim StartPoint As PointF
            Dim EndPoint As PointF
            If Pos.GeneralStatements.UseEdgeInfills Then
                ' With edge infills, both edges keep pl plus the corner infill length free at the
                ' corner.
                CornerInfillMargin = New SizeF(CSng(PlWidth + InfillCornerLength), CSng(PlWidth + InfillCornerLength))
                ' Both measures need at least one x section and one y section, because Last and
                ' Min throw on an empty sequence.
                Dim potentialWith = CornerRect.Location.X - PlWidth - Xsections.Last.EndPoint.X
                Dim potentialHeigth = Ysections.Min(Function(section) section.StartPoint.Y) - CornerRect.Location.Y
                ' In this branch InfillCornerLength is 50, so each free length must reach 50 mm
                ' before the ECK section is placed.
                Dim minEdgeLength = CSng(System.Math.Max(INFILL_MIN_LENGTH, InfillCornerLength))
                If potentialWith >= minEdgeLength AndAlso potentialHeigth >= minEdgeLength Then
                    ' The ECK section runs from pl + infill length before the corner on the x edge
                    ' to infill length past the corner on the y edge.
                    Dim ls = New LayingSection(_serviceContainer, "ECK", CornerRect.Location + New SizeF(-CSng(InfillCornerLength + PlWidth), 0), CornerRect.Location + New SizeF(0, CSng(InfillCornerLength)))
                    ' infill lay-laying-section and strategy
                    Dim InFillestrategy As New InFillsCornerHIT2Strategy(_serviceContainer, PlWidth + InfillCornerLength) With {.Angel = Degree.Create}
                    ls.SubLayingSectionList(0).LayingStrategyList.Add(InFillestrategy)
                    ls.Start()
                    layingInfillSections.Add(ls)
                End If
            Else
                ' Without edge infills, the x edge keeps pl free by default and the y edge keeps
                ' none.
                Dim XIntend = PlWidth
                Dim YIntend = 0.0
                ' Example: corner (4000,1000), pl=80, first y section starting at 1100 gives
                ' |1100−1080| = 20 < 40, so YIntend=80. A last x end at 3700 then gives
                ' |3700−4080| = 380 > 40, so XIntend=0 and the margin becomes (0,80).
                If System.Math.Abs(Ysections.First.StartPoint.Y - (CornerRect.Location.Y + PlWidth)) < INFILL_MIN_LENGTH Then
                    YIntend = PlWidth
                    If System.Math.Abs(Xsections.Last.EndPoint.X - (CornerRect.Location.X + PlWidth)) > INFILL_MIN_LENGTH Then
                        XIntend = 0
                    End If
                End If
                CornerInfillMargin = New SizeF(XIntend, YIntend)

            End If
            ' This works out to (0, Lky), the outer end of the x edge.
            StartPoint = CornerRect.Location + New SizeF(-CSng(Geo.B(Measurement.Linear.mm) - Geo.Lkx(Measurement.Linear.mm)), 0)
            ' The loop runs Count + 1 times: the gap before the first section, the gaps between
            ' sections, and a final gap up to the corner less the margin width.
            For i = 0 To Xsections.Count
                If i > 0 Then
                    StartPoint = Xsections(i - 1).EndPoint
                End If
                If i < Xsections.Count Then
                    EndPoint = Xsections(i).StartPoint
                Else
                    EndPoint = CornerRect.Location - New SizeF(CornerInfillMargin.Width, 0)
                End If
                ' Overlapping or touching neighbours give no gap, so no section is made for them.
                If StartPoint.X < EndPoint.X Then
                    Dim ls = New LayingSection(_serviceContainer, "x", StartPoint, EndPoint)
                    ' Gaps of 40 mm or less are dropped, so tiny leftovers get no infill.
                    If ls.Length > INFILL_MIN_LENGTH Then
                        ' infill lay-laying-section and strategy
                        Dim InFillestrategy As New InFillsHIT2Strategy(_serviceContainer, ls.Length)
                        ls.SubLayingSectionList(0).LayingStrategyList.Add(InFillestrategy)
                        ls.Start()
                        layingInfillSections.Add(ls)
                    End If

                End If
            Next

            ' The first y gap starts at the corner shifted by the margin height.
            StartPoint = CornerRect.Location + New SizeF(0, CornerInfillMargin.Height)
            For i = 0 To Ysections.Count
                If i > 0 Then
                    StartPoint = Ysections(i - 1).EndPoint
                End If
                If i < Ysections.Count Then
                    EndPoint = Ysections(i).StartPoint
                Else
                    ' The last y gap ends at y = L, since the corner Y is Lky and the added height
                    ' is L − Lky.
                    EndPoint = CornerRect.Location + New SizeF(0, CSng(Geo.L(Measurement.Linear.mm) - Geo.Lky(Measurement.Linear.mm)))
                End If
                If StartPoint.Y < EndPoint.Y Then
                    Dim ls = New LayingSection(_serviceContainer, "y", StartPoint, EndPoint)
                    If ls.Length > INFILL_MIN_LENGTH Then
                        ' infill lay-laying-section and strategy
                        Dim InFillestrategy As New InFillsHIT2Strategy(_serviceContainer, ls.Length)
                        ls.SubLayingSectionList(0).LayingStrategyList.Add(InFillestrategy)
                        ls.Start()
                        layingInfillSections.Add(ls)
                    End If
                End If
            Next
        End If
        Return layingInfillSections.AsReadOnly()

    End Function
    ''' <summary>
    ''' Checks if the use of elements is enables
    ''' </summary>
    ''' <returns>a value whether to use x elements or not</returns>
    Private Function UseXElements() As Boolean
        ' If the service is missing or disabled, the result is True, so the interval strategy is
        ' the default rather than the partial-arrangement one.
        Dim plus = ServiceContainerExtensions.GetService(Of HIT.Contract.IPlusService)(_serviceContainer)

        If Not Object.ReferenceEquals(plus, Nothing) AndAlso plus.Enabled Then
            Return plus.XElementsEnabled
        End If

        Return True
    End Function

    ''' <summary>
    ''' Adds x transport-anchor sections. When the anchor strategy succeeded, each prepared element
    ''' becomes one section with a single-element strategy. Otherwise, sections are derived from the
    ''' anchor parts' margins and widths with no strategy attached.
    ''' </summary>
    Protected Overrides Sub CreateTALayingSectionsX()


        Dim ctrl = ServiceContainerExtensions.GetService(Of IViewController)(Me._serviceContainer)
        ' Geometry is read again from the controller instead of the Geo field.
        Dim geometry = DirectCast(ctrl.Model, HitPosition).Geometry.GetComponentObject(Of Case5SlabGeometrie)()

        If Me.m_TAStrategyIsSuccessful Then

            If Not m_TAElementsX Is Nothing Then
                If Not m_TAElementsX.Count = 0 Then
                    For Each element As ISelectableHitElement In m_TAElementsX
                        Dim ls = New LayingSection(Me._serviceContainer, "x", New System.Drawing.PointF(CSng(element.xStart), CSng(geometry.Lky(Measurement.Linear.mm))),
                                               New System.Drawing.PointF(CSng(element.xEnd), CSng(geometry.Lky(Measurement.Linear.mm))))


                        Dim BearingStrategy As ILayingSectionStrategy = Nothing


                        Dim elementStrategy = New OneElementLayingSectionStrategy(element)


                        'laying section offset
                        'laying section strategy
                        'wire cutting
                        ls.SubLayingSectionList(0).LayingStrategyList.Add(elementStrategy)

                        ls.Start()


                        ' search for first matching x section with a start greater than end of the TA

                        Dim lastItem = m_LayingSelectionList.Where(Function(n) n.Direction.Equals("x")) _
                       .FirstOrDefault(Function(n) ls.EndPoint.X <= n.StartPoint.X)

                        ' The search runs in list order, so the anchor lands just before the first
                        ' x section starting at or after its end.
                        If lastItem IsNot Nothing Then
                            Dim lastI = m_LayingSelectionList.IndexOf(lastItem)
                            m_LayingSelectionList.Insert(lastI, ls)
                        End If

                        ' add transport anchors
                        If Not m_LayingSelectionList.Contains(ls) Then
                            ' Insert has already added the section when a later x section exists,
                            ' so this check only appends anchors lying beyond every x section.
                            m_LayingSelectionList.Add(ls)
                        End If
                    Next
                End If
            End If
        Else


            ' This local shadows the Pos field and is read fresh from the controller.
            Dim Pos As HitPosition = ctrl.Model
            Dim NoOfParts = Pos.SpecialElements.TransportAnchors.XTransportAnchorParts.Count
            Dim XDistance = 0.0
            For PartNo = 0 To NoOfParts - 1
                ' Margins accumulate, so each part is centred at the running sum. Example: margins
                ' 500 and 1200 with width 100 give sections 450–550 and 1650–1750.
                XDistance += Pos.SpecialElements.TransportAnchors.XTransportAnchorParts(PartNo).Margin(Measurement.Linear.mm)
                Dim PartW2 = Pos.SpecialElements.TransportAnchors.XTransportAnchorParts(PartNo).Width(Measurement.Linear.mm) / 2
                Dim ls = New LayingSection(Me._serviceContainer, "x", New System.Drawing.PointF(CSng(XDistance - PartW2), CSng(geometry.Lky(Measurement.Linear.mm))),
                                               New System.Drawing.PointF(CSng(XDistance + PartW2), CSng(geometry.Lky(Measurement.Linear.mm))))


                ' search for first matching x section with a start greater than end of the TA

                Dim lastItem = m_LayingSelectionList.Where(Function(n) n.Direction.Equals("x")) _
                                    .FirstOrDefault(Function(n) ls.EndPoint.X <= n.StartPoint.X)

                ' As on the element path above, an anchor with no later x section is appended.
                If lastItem IsNot Nothing Then
                    Dim lastI = m_LayingSelectionList.IndexOf(lastItem)
                    m_LayingSelectionList.Insert(lastI, ls)
                End If
                If Not m_LayingSelectionList.Contains(ls) Then
                    m_LayingSelectionList.Add(ls)
                End If
            Next
        End If
    End Sub

    Protected Overrides Sub CreateTALayingSectionsY()

        Dim ctrl = ServiceContainerExtensions.GetService(Of IViewController)(Me._serviceContainer)
        Dim geometry = DirectCast(ctrl.Model, HitPosition).Geometry.GetComponentObject(Of Case5SlabGeometrie)()

        If Me.m_TAStrategyIsSuccessful Then
            If Not Me.m_TAElementsY Is Nothing Then
                If Not Me.m_TAElementsY.Count = 0 Then
                    For Each element As ISelectableHitElement In m_TAElementsY
                        ' On the y edge, the element's xStart and xEnd are used as y coordinates.
                        Dim ls = New LayingSection(Me._serviceContainer, "y", New System.Drawing.PointF(CSng(geometry.B(Measurement.Linear.mm) - geometry.Lkx(Measurement.Linear.mm)), CSng(element.xStart)),
                                               New System.Drawing.PointF(CSng(geometry.B(Measurement.Linear.mm) - geometry.Lkx(Measurement.Linear.mm)), CSng(element.xEnd)))


                        Dim BearingStrategy As ILayingSectionStrategy = Nothing


                        Dim elementStrategy = New OneElementLayingSectionStrategy(element)

                        'laying section offset
                        'laying section strategy
                        'wire cutting
                        ls.SubLayingSectionList(0).LayingStrategyList.Add(elementStrategy)

                        ls.Start()

                        ' search for first matching y section with a start greater than end of the TA
                        ' add transport anchors
                        Dim lastItem = m_LayingSelectionList.Where(Function(n) n.Direction.Equals("y")) _
                       .FirstOrDefault(Function(n) ls.EndPoint.Y <= n.StartPoint.Y)

                        ' This mirrors the x path: the anchor is inserted before the first y
                        ' section starting at or after the anchor's end.
                        If lastItem IsNot Nothing Then
                            Dim lastI = m_LayingSelectionList.IndexOf(lastItem)
                            m_LayingSelectionList.Insert(lastI, ls)
                        End If

                        If Not m_LayingSelectionList.Contains(ls) Then
                            m_LayingSelectionList.Add(ls)
                        End If
                    Next
                End If
            End If
        Else
            Dim Pos As HitPosition = ctrl.Model
            Dim NoOfParts = Pos.SpecialElements.TransportAnchors.YTransportAnchorParts.Count
            Dim YDistance = 0.0
            For PartNo = 0 To NoOfParts - 1
                ' Y anchor centres accumulate from margins the same way as on the x edge, from y =
                ' 0.
                YDistance += Pos.SpecialElements.TransportAnchors.YTransportAnchorParts(PartNo).Margin(Measurement.Linear.mm)
                Dim PartW2 = Pos.SpecialElements.TransportAnchors.YTransportAnchorParts(PartNo).Width(Measurement.Linear.mm) / 2
                Dim ls = New LayingSection(Me._serviceContainer, "y", New System.Drawing.PointF(CSng(geometry.B(Measurement.Linear.mm) - geometry.Lkx(Measurement.Linear.mm)), CSng(YDistance - PartW2)),
                                               New System.Drawing.PointF(CSng(geometry.B(Measurement.Linear.mm) - geometry.Lkx(Measurement.Linear.mm)), CSng(YDistance + PartW2)))

                ' search for first matching y section with a start greater than end of the TA

                Dim lastItem = m_LayingSelectionList.Where(Function(n) n.Direction.Equals("y")) _
               .FirstOrDefault(Function(n) ls.EndPoint.Y <= n.StartPoint.Y)

                ' As on the x side, an anchor with no later y section is appended.
                If lastItem IsNot Nothing Then
                    Dim lastI = m_LayingSelectionList.IndexOf(lastItem)
                    m_LayingSelectionList.Insert(lastI, ls)
                End If
                If Not m_LayingSelectionList.Contains(ls) Then
                    m_LayingSelectionList.Add(ls)
                End If
            Next
        End If
    End Sub

End Class
