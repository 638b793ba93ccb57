' Builds the laying sections for a slab whose bearings lie along the edge at y = L (direction "x")
' and along x = 0 (direction "y"). It also adds infill sections in the gaps and an optional corner
' piece where the two edges meet. GetLayingSelectionList is the entry point: it prepares HT and TA
' elements, stores the current HitPosition and slab geometry in Pos and m_geometrie, and then
' branches to the one-piece or multi-piece generator, which read those fields. Each section gets
' one strategy whose geometric range is paired with FEM bearing node coordinates multiplied by
' 1000, and it is started before being added. FEM bearings are taken in list order, x bearings
' before y bearings.
Imports HIT.Contract
Imports HIT.Project
Imports SellaVia.Common
Imports SellaVia.Measurement
Imports FentaVan.Extensions
Imports SellaVia.FEM
Imports System.Drawing
Imports System.Runtime.CompilerServices

''' <summary>
''' Builds on the shared HIT2 selection base, whose fields m_HTElementsX, m_HTElementsY and
''' m_LayingSelectionList and whose HT/TA helper methods are used below.
''' </summary>
Public Class Case4HIT2Selection
    Inherits CaseHIT2SelectionBase
    Implements ICaseSelection

    'Enforced Width and tolerance of Infills (No Bearing between Infill and Corner Infill, Edge Infill)
    Const INFILL_MIN_LENGTH = 40.0

    ''' <summary>Length of infill Corners and Slab Edges.</summary>
    Public ReadOnly Property InfillCornerLength() As Double
        Get
            ' IIf yields an Object that is converted to Double, so the length is 50 only when
            ' infills between bearings and edge infills are both switched on, and 0 otherwise.
            ' Every corner-side end of a section is shifted by this value, so with the setting off
            ' the bearings run right to the corner.
            Return IIf(Pos.GeneralStatements.ArrangeInfillsBetweenBearings _
                    AndAlso Pos.GeneralStatements.UseEdgeInfills, 50, 0)
        End Get
    End Property

    ''' <summary>
    ''' VB runs field initializers after the MyBase.New call, so m_ServiceProvider has already been
    ''' set by the base constructor when this copy is taken.
    ''' </summary>
    Private ReadOnly ServiceProvider As IServiceProvider = m_ServiceProvider ' set after MyBase.New
    Public Sub New(ByVal serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub
    ''' <summary>
    ''' Pos and m_geometrie are only assigned in GetLayingSelectionList; the Generate methods read
    ''' them, so calling those methods before it fails with a null reference.
    ''' </summary>
    Dim Pos As HitPosition
    Dim m_geometrie As Case4SlabGeometrie

    ''' <summary>
    ''' Generate Layingsections.
    ''' </summary>
    ''' <returns>new LayingSelection object.</returns>
    Public Function GetLayingSelectionList() As List(Of Contract.ILayingSection) Implements ICaseSelection.GetLayingSelectionList
        ' With no FEM bearing there is nothing to pair the geometry with, so Nothing is returned
        ' instead of an empty list, and callers must test for it.
        If FemBearingList.GetInstance().Bearing.Count < 1 Then
            Return Nothing
        End If
        'Create HT elements
        CreateHTElements()
        'Create TA elements
        CreateTAElements()
        Dim vc As SellaVia.Common.IViewController = ServiceProvider.GetService(Of SellaVia.Common.IViewController)
        ' The view model must be a HitPosition; CType throws otherwise.
        Pos = CType(vc.Model, HitPosition)

        'geometry
        m_geometrie = CType(CType(vc.Model, HitPosition).Geometry.GetComponent(Of Case2SlabGeometrie)(), Case4SlabGeometrie)
        'layingselections.
        Dim BearingData = Pos.Bearing.GetComponent(Of HitBearingBase)
        ' Only OnePiece selects the fixed two-bearing layout; every other piece type goes through
        ' the per-part multi-piece path.
        If BearingData.Piece = BearingPieceType.OnePiece Then
            Return GenerateOnePieceBearing(CType(BearingData, HitBearingCase4))
        Else
            Return GenerateMultiPieceBearing(CType(BearingData, HitBearingCase4))
        End If

    End Function

    ''' <summary>
    ''' No pre-camber is applied in this case; the value is always 0.
    ''' </summary>
    Public Function GetPreCamber() As Double Implements ICaseSelection.GetPreCamber
        Return 0
    End Function

    ''' <summary>
    ''' Lays out two bearing sections, using FEM bearing 0 for the x edge and bearing 1 for the y
    ''' edge, followed by optional infills. Sections are appended in the order x, y, notch start,
    ''' notch end, corner.
    ''' </summary>
    Protected Function GenerateOnePieceBearing(ByVal BearingData As HitBearingCase4) As List(Of ILayingSection)
        Dim LayingSelection As New List(Of ILayingSection)
        'Bearing X
        '############
        Dim layingSectionX = New LayingSection(ServiceProvider, _
                "x", _
                New PointF(InfillCornerLength, m_geometrie.L(Linear.mm)), _
                 New PointF(m_geometrie.B(Linear.mm) - BearingData.NotchEnd(Linear.mm), m_geometrie.L(Linear.mm)))
        Dim bearingStrategy As ILayingSectionStrategy = Nothing
        ' Pairs the section's geometric x range with bearing 0's node x values multiplied by 1000
        ' to match the millimetre geometry. Example: B = 3000, NotchEnd = 400, corner length 50
        ' gives a section from x = 50 to 2600 at y = L.
        Dim geoFemSync = New GeoFEMSynchronization(New StartEndValue(layingSectionX.SubLayingSectionList(0).xStart, layingSectionX.SubLayingSectionList(0).xEnd), New StartEndValue(FemBearingList.GetInstance.Bearing(0).StartNode.X * 1000, FemBearingList.GetInstance.Bearing(0).EndNode.X * 1000))
        ' Bearings longer than HitSelection.maxLengthOfPointSupport (after the same scaling) are
        ' laid as line bearings with the partial-element strategy, and shorter ones get the
        ' point-support strategy. Both receive the HT elements in m_HTElementsX.
        If FemBearingList.GetInstance.Bearing(0).l * 1000 > HitSelection.maxLengthOfPointSupport Then
            bearingStrategy = New FemHIT2AbsMaxMVPartialElementArrangementLayingSectionStrategy(ServiceProvider,
                                                                                                FemBearingList.GetInstance.Bearing(0),
                                                                                                geoFemSync,
                                                                                                True,
                                                                                                False,
                                                                                                layingSectionX,
                                                                                                False) With {.HTElements = m_HTElementsX}
        Else 'FemHit2PointSupportStratgy
            bearingStrategy = New FemHit2PointSupportStratgy(ServiceProvider,
                                                             FemBearingList.GetInstance.Bearing(0),
                                                             geoFemSync) With {.HTElements = m_HTElementsX}
        End If
        Dim vc As SellaVia.Common.IViewController = ServiceProvider.GetService(Of SellaVia.Common.IViewController)
        ' The geometry is fetched again as Case2SlabGeometrie for the concrete covers nomC and
        ' nomCy used in the bearing properties.
        Dim geometrie As Case2SlabGeometrie = CType(CType(vc.Model, HitPosition).Geometry.GetComponent(Of Case2SlabGeometrie)(), Case2SlabGeometrie)
        ' Height offset type and width parallel to X plus cover nomC; these are assigned before
        ' the strategy is added and the section is started.
        bearingStrategy.BearingProperties = New BearingProperties(BearingData.HeightOffsetParallelToX.OffsetType, BearingData.HeightOffsetParallelToX.Width(Linear.mm), geometrie.nomC(Linear.mm))
        layingSectionX.SubLayingSectionList(0).LayingStrategyList.Add(bearingStrategy)
        layingSectionX.Start()
        LayingSelection.Add(layingSectionX)
        ' Runs after Start, on the already laid-out x section.
        PostCheckHTElements(layingSectionX)

        'Bearing Y
        '############
        Dim layingSectionY = New LayingSection(ServiceProvider,
                                               "y",
                                               New PointF(0, BearingData.NotchStart(Linear.mm)),
                                               New PointF(0, m_geometrie.L(Linear.mm) - InfillCornerLength))
        ' Cleared so the y branch builds its own strategy; the x strategy stays with the x
        ' section.
        bearingStrategy = Nothing
        ' Same pairing for the y edge: the geometric range from NotchStart to L -
        ' InfillCornerLength against bearing 1's node y values. Example: L = 2000, NotchStart =
        ' 300, corner length 50 gives 300 to 1950.
        geoFemSync = New GeoFEMSynchronization(New StartEndValue(layingSectionY.SubLayingSectionList(0).xStart, layingSectionY.SubLayingSectionList(0).xEnd), New StartEndValue(FemBearingList.GetInstance.Bearing(1).StartNode.Y * 1000, FemBearingList.GetInstance.Bearing(1).EndNode.Y * 1000))
        ' Same length test as for x, but with m_HTElementsY and different boolean flags passed to
        ' the line-bearing strategy.
        If FemBearingList.GetInstance.Bearing(1).l * 1000 > HitSelection.maxLengthOfPointSupport Then
            bearingStrategy = New FemHIT2AbsMaxMVPartialElementArrangementLayingSectionStrategy(ServiceProvider,
                                                                                                FemBearingList.GetInstance.Bearing(1),
                                                                                                geoFemSync,
                                                                                                False,
                                                                                                True,
                                                                                                layingSectionY,
                                                                                                True) With {.HTElements = m_HTElementsY}
        Else 'FemHit2PointSupportStratgy
            bearingStrategy = New FemHit2PointSupportStratgy(ServiceProvider,
                                                             FemBearingList.GetInstance.Bearing(1),
                                                             geoFemSync) With {.HTElements = m_HTElementsY}
        End If
        ' The y offset is read through the HitBearingCase3 view of the bearing data, with cover
        ' nomCy.
        bearingStrategy.BearingProperties = New BearingProperties(CType(BearingData, HitBearingCase3).HeightOffsetParallelToY.OffsetType, CType(BearingData, HitBearingCase3).HeightOffsetParallelToY.Width(Linear.mm), geometrie.nomCy(Linear.mm))
        layingSectionY.SubLayingSectionList(0).LayingStrategyList.Add(bearingStrategy)
        layingSectionY.Start()
        LayingSelection.Add(layingSectionY)
        PostCheckHTElements(layingSectionY)

        'InFill Elements
        '############
        If Pos.GeneralStatements.ArrangeInfillsBetweenBearings Then
            'Notch Start
            If BearingData.NotchStart(Linear.mm) > 0 Then
                ' Fills the x = 0 edge from y = 0 up to where the y bearing begins; skipped when
                ' NotchStart is 0.
                Dim layingSectionNotchStart = New LayingSection(ServiceProvider,
                                                                "y",
                                                                New PointF(0, 0),
                                                                New PointF(0, BearingData.NotchStart(Linear.mm)))
                ' Infill strategies are sized by the length of their section.
                Dim notchStartStrategy = New InFillsHIT2Strategy(ServiceProvider, layingSectionNotchStart.Length)
                layingSectionNotchStart.SubLayingSectionList(0).LayingStrategyList.Add(notchStartStrategy)
                layingSectionNotchStart.Start()
                LayingSelection.Add(layingSectionNotchStart)
            End If

            'Notch End
            If BearingData.NotchEnd(Linear.mm) > 0 Then
                ' Fills the y = L edge from B - NotchEnd, where the x bearing stops, out to the
                ' slab width B.
                Dim layingSectionNotchEnd = New LayingSection(ServiceProvider,
                                                              "x",
                                                              New PointF(m_geometrie.B(Linear.mm) - BearingData.NotchEnd(Linear.mm), m_geometrie.L(Linear.mm)),
                                                              New PointF(m_geometrie.B(Linear.mm), m_geometrie.L(Linear.mm)))
                Dim notchEndStrategy = New InFillsHIT2Strategy(ServiceProvider, layingSectionNotchEnd.Length)
                layingSectionNotchEnd.SubLayingSectionList(0).LayingStrategyList.Add(notchEndStrategy)
                layingSectionNotchEnd.Start()
                LayingSelection.Add(layingSectionNotchEnd)
            End If

            'Edge infills
            If Pos.GeneralStatements.UseEdgeInfills Then
                Dim Insulation As Double = Pos.GeneralStatements.InsulatingWidth
                ' The corner piece runs from (InfillCornerLength, L + insulation) to (-insulation,
                ' L - InfillCornerLength), outside both slab edges. Example: insulation 80 and
                ' corner length 50 give (50, L + 80) to (-80, L - 50) and a strategy length of
                ' 130.
                Dim layingSectionOut = New LayingSection(ServiceProvider,
                                                         "ECK",
                                                         New PointF(InfillCornerLength, m_geometrie.L(Linear.mm) + Insulation),
                                                         New PointF(-Insulation, m_geometrie.L(Linear.mm) - InfillCornerLength))
                Dim Angel = Degree.Create(-180)
                Dim InfillCornerStrategy = New InFillsCornerHIT2Strategy(ServiceProvider, Insulation + InfillCornerLength) With {.Angel = Angel}
                layingSectionOut.SubLayingSectionList(0).LayingStrategyList.Add(InfillCornerStrategy)
                layingSectionOut.Start()
                LayingSelection.Add(layingSectionOut)
            End If

        End If

        Return LayingSelection
    End Function

    ''' <summary>
    ''' Index starts at -1 and is passed ByRef, so the x and y generators share one running FEM
    ''' bearing counter. Example: x parts supported/unsupported/supported followed by two supported
    ''' y parts use bearings 0 and 1 for x and bearings 2 and 3 for y.
    ''' </summary>
    Protected Function GenerateMultiPieceBearing(ByVal BearingData As HitBearingCase4) As List(Of ILayingSection)
        m_LayingSelectionList = New List(Of ILayingSection)
        Dim Index As Integer = -1
        Dim LayingSectionListX As IList(Of ILayingSection) = GenerateMultiPieceBearingX(BearingData, Index)
        m_LayingSelectionList.AddRange(LayingSectionListX)
        Dim LayingSectionListY As IList(Of ILayingSection) = GenerateMultiPieceBearingY(BearingData, Index)
        m_LayingSelectionList.AddRange(LayingSectionListY)
        ' Infills are derived from the combined x and y bearing sections collected so far.
        Dim LayingSectionListInfill As IList(Of ILayingSection) = GenerateMultiPieceBearingInfills(m_LayingSelectionList)
        m_LayingSelectionList.AddRange(LayingSectionListInfill)
        ' HT and TA sections are created only after all bearing and infill sections are in
        ' m_LayingSelectionList.
        CreateHTLayingSections()
        CreateTALayingSections()


        Return m_LayingSelectionList
    End Function

    ''' <summary>
    ''' Makes one x section per supported part, at y = L, between the FEM bearing's start and end
    ''' node x values multiplied by 1000. Unsupported parts produce no section and take no FEM
    ''' bearing index.
    ''' </summary>
    Protected Function GenerateMultiPieceBearingX(ByVal BearingData As HitBearingCase4, ByRef bearingIndex As Integer) As IList(Of ILayingSection)
        Dim Insulation As Double = Pos.GeneralStatements.InsulatingWidth
        Dim LayingSelections As New List(Of ILayingSection)

        For i = 0 To BearingData.XBearingParts.Count - 1
            If BearingData.XBearingParts(i).Support <> SupportType.Unsupported Then
                bearingIndex += 1
                Dim femBearing As FemBearing = FemBearingList.GetInstance.Bearing(bearingIndex)

                Dim layingSectionX = New LayingSection(ServiceProvider,
                                                       "x",
                                                       New PointF(femBearing.StartNode.X * 1000, m_geometrie.L(Linear.mm)),
                                                       New PointF(femBearing.EndNode.X * 1000, m_geometrie.L(Linear.mm)))
                Dim bearingStrategy As ILayingSectionStrategy = Nothing
                ' Only the geometric range is passed here, unlike in the one-piece layout.
                Dim geoFemSync = New GeoFEMSynchronization(New StartEndValue(layingSectionX.SubLayingSectionList(0).xStart, layingSectionX.SubLayingSectionList(0).xEnd))
                ' Long bearings use the plain AbsMaxMV strategy, short ones the point-support
                ' strategy; neither is given HT elements here.
                If femBearing.l * 1000 > HitSelection.maxLengthOfPointSupport Then
                    bearingStrategy = New FemHIT2AbsMaxMVLayingSectionStrategy(ServiceProvider,
                                                                            femBearing,
                                                                            geoFemSync)
                Else 'Point support
                    bearingStrategy = New FemHit2PointSupportStratgy(ServiceProvider, femBearing, geoFemSync)
                End If
                ' Each part supplies its own height offset type, offset width and concrete cover.
                bearingStrategy.BearingProperties = New BearingProperties(BearingData.XBearingParts(i).HeightOffsetType, BearingData.XBearingParts(i).HeightOffsetWidth(Linear.mm), BearingData.XBearingParts(i).ConcreteCover(Linear.mm))
                layingSectionX.SubLayingSectionList(0).LayingStrategyList.Add(bearingStrategy)
                layingSectionX.Start()
                LayingSelections.Add(layingSectionX)
                Dim xEndPos As Single = CSng(femBearing.EndNode.X * 1000)
            End If
        Next
        Return LayingSelections
    End Function

    ''' <summary>
    ''' Mirrors the x generator along x = 0 using the FEM node y values. It continues from the
    ''' counter the x generator left, so it must run second.
    ''' </summary>
    Protected Function GenerateMultiPieceBearingY(ByVal BearingData As HitBearingCase4, ByRef bearingIndex As Integer) As IList(Of ILayingSection)
        Dim Insulation As Double = Pos.GeneralStatements.InsulatingWidth
        Dim LayingSelections As New List(Of ILayingSection)

        For i = 0 To CType(BearingData, HitBearingCase3).YBearingParts.Count - 1
            If CType(BearingData, HitBearingCase3).YBearingParts(i).Support <> SupportType.Unsupported Then
                bearingIndex += 1
                Dim femBearing As FemBearing = FemBearingList.GetInstance.Bearing(bearingIndex)

                Dim layingSectionY = New LayingSection(ServiceProvider,
                                                       "y",
                                                       New PointF(0, femBearing.StartNode.Y * 1000),
                                                       New PointF(0, femBearing.EndNode.Y * 1000))
                Dim bearingStrategy As ILayingSectionStrategy = Nothing
                Dim geoFemSync = New GeoFEMSynchronization(New StartEndValue(layingSectionY.SubLayingSectionList(0).xStart, layingSectionY.SubLayingSectionList(0).xEnd))
                If femBearing.l * 1000 > HitSelection.maxLengthOfPointSupport Then
                    bearingStrategy = New FemHIT2AbsMaxMVLayingSectionStrategy(ServiceProvider, femBearing, geoFemSync)
                Else
                    bearingStrategy = New FemHit2PointSupportStratgy(ServiceProvider, femBearing, geoFemSync)
                End If
                bearingStrategy.BearingProperties = New BearingProperties(CType(BearingData, HitBearingCase3).YBearingParts(i).HeightOffsetType, CType(BearingData, HitBearingCase3).YBearingParts(i).HeightOffsetWidth(Linear.mm), CType(BearingData, HitBearingCase3).YBearingParts(i).ConcreteCover(Linear.mm))
                layingSectionY.SubLayingSectionList(0).LayingStrategyList.Add(bearingStrategy)
                layingSectionY.Start()
                LayingSelections.Add(layingSectionY)
                Dim yEndPos As Single = CSng(femBearing.EndNode.Y * 1000)
            End If
        Next
        Return LayingSelections
    End Function

    ''' <summary>
    ''' Creates infill sections for the gaps along y = L between x sections and along x = 0 between
    ''' y sections, plus the corner piece when edge infills are on. The list stays empty when
    ''' infills between bearings are switched off.
    ''' </summary>
    Protected Function GenerateMultiPieceBearingInfills(ByVal layingSections As IList(Of ILayingSection)) As IList(Of ILayingSection)
        Dim list As New List(Of ILayingSection)
        Dim insulation As Single = CType(Pos.GeneralStatements.InsulatingWidth, Single)
        ' r starts at the outer corner (-insulation, L + insulation) and is B + insulation wide,
        ' so r.Location.X + width is B and r.Location.Y - insulation is L. Example: B = 3000, L =
        ' 2000, insulation 80 gives location (-80, 2080) and size 3080 x 2080.
        Dim bounds As New SizeF(m_geometrie.B(Linear.mm) + insulation, insulation + m_geometrie.L(Linear.mm))
        Dim r As New RectangleF(New PointF(-insulation, m_geometrie.L(Linear.mm) + insulation), bounds)

        ' Filtering keeps the input order. The gap loops treat neighbouring entries as adjacent
        ' and make no infill where an end does not lie before the next start, so sections are
        ' expected in increasing coordinate order.
        Dim layingsectionsX = layingSections.Where(Function(section) String.Equals(section.Direction, "x", StringComparison.InvariantCultureIgnoreCase)).ToList()
        Dim layingsectionsY = layingSections.Where(Function(section) String.Equals(section.Direction, "y", StringComparison.InvariantCultureIgnoreCase)).ToList()

        If Pos.GeneralStatements.ArrangeInfillsBetweenBearings Then

            'make sure that Inlay sections are created
            Dim xcorner As SizeF
            Dim bottomRightY As Single
            Dim leftMostX As Single

            If Pos.GeneralStatements.UseEdgeInfills Then
                'Create Corner Infill
                '######################
                xcorner = New SizeF(insulation + InfillCornerLength, insulation + InfillCornerLength)
                ' First and Max need at least one x and one y section. leftMostX is the distance
                ' from the outer edge -insulation to the first x bearing, and bottomRightY is the
                ' distance from the highest y bearing end to the outer line L + insulation.
                leftMostX = layingsectionsX.First().StartPoint.X + insulation
                bottomRightY = bounds.Height - layingsectionsY.Max(Function(section) section.EndPoint.Y)
                Dim size As New SizeF(leftMostX, bottomRightY)
                ' ... Is bearing longer than 50 + Insulation ?
                If (size.Width >= Math.Max(INFILL_MIN_LENGTH, insulation + InfillCornerLength) AndAlso (size.Height >= Math.Max(INFILL_MIN_LENGTH, insulation + InfillCornerLength))) Then
                    Dim layingSectionOut = New LayingSection(ServiceProvider,
                                                       "ECK",
                                                       New PointF(InfillCornerLength, bounds.Height),
                                                       New PointF(-insulation, m_geometrie.L(Linear.mm) - InfillCornerLength))
                    Dim Angel = Degree.Create(-180)
                    Dim InfillCornerStrategy = New InFillsCornerHIT2Strategy(ServiceProvider, insulation + InfillCornerLength) With {.Angel = Angel}
                    layingSectionOut.SubLayingSectionList(0).LayingStrategyList.Add(InfillCornerStrategy)
                    layingSectionOut.Start()
                    list.Add(layingSectionOut)
                End If
            Else
                'rectangular HIT Elements, but smaller on the orthogonal side
                Dim width = insulation
                Dim height As Single = 0
                ' Without edge infills, width starts at insulation and height at 0. If the last y
                ' bearing ends within 40 of L, height becomes insulation so the y gaps stop at L.
                ' If additionally the first x bearing starts more than 40 from x = 0, width
                ' becomes 0 so the x gaps begin at the outer edge -insulation.
                If Math.Abs(layingsectionsY.Last.EndPoint.Y - (r.Location.Y - insulation)) < INFILL_MIN_LENGTH Then
                    'no bearing to the absolute right on the lower insulation bar
                    height = insulation
                    If Math.Abs(layingsectionsX.First.StartPoint.X - (r.Location.X + insulation)) > INFILL_MIN_LENGTH Then
                        'no bearing in the top left
                        width = 0
                    End If
                End If
                xcorner = New SizeF(width, height)
            End If

            'Beginning of first Bearing piece in x direction
            Dim layingSectionEnd As PointF = r.Location + New SizeF(xcorner.Width, -insulation)
            'Gaps in the x-Direction
            For i = 0 To layingsectionsX.Count
                ' The loop runs Count + 1 times: from the corner start (-insulation +
                ' xcorner.Width, L) to the first section, then between sections, and finally from
                ' the last end to (B, L). Example: B = 1000, insulation 80, xcorner.Width 130 and
                ' sections 200–500 and 600–950 give gaps 50–200, 500–600 and 950–1000.
                If i > 0 Then
                    layingSectionEnd = layingsectionsX(i - 1).EndPoint
                End If

                Dim layingSectionStart As PointF
                If i < layingsectionsX.Count Then
                    layingSectionStart = layingsectionsX(i).StartPoint
                Else
                    layingSectionStart = r.Location + New SizeF(r.Size.Width, -insulation)
                End If
                If layingSectionEnd.X < layingSectionStart.X Then
                    Dim layingSectionInfill = New LayingSection(ServiceProvider,
                                                    "x",
                                                    layingSectionEnd,
                                                    layingSectionStart)
                    ' Gaps of 40 or less are dropped, and the section object is discarded without
                    ' being started.
                    If layingSectionInfill.Length > INFILL_MIN_LENGTH Then
                        Dim infillStrategy = New InFillsHIT2Strategy(ServiceProvider, layingSectionInfill.Length)
                        layingSectionInfill.SubLayingSectionList(0).LayingStrategyList.Add(infillStrategy)
                        layingSectionInfill.Start()
                        list.Add(layingSectionInfill)
                    End If
                End If
            Next
            'intial Point 
            layingSectionEnd = r.Location + New SizeF(insulation, -(m_geometrie.L(Linear.mm) + insulation))
            'Gaps in the y-Direction
            For i = 0 To layingsectionsY.Count
                ' Same scheme for y, starting at (0, 0) and closing at (0, L + insulation -
                ' xcorner.Height). With edge infills that point is L - InfillCornerLength, where
                ' the corner piece begins.
                If i > 0 Then
                    layingSectionEnd = layingsectionsY(i - 1).EndPoint
                End If

                Dim layingSectionStart As PointF
                If i < layingsectionsY.Count Then
                    layingSectionStart = layingsectionsY(i).StartPoint
                Else
                    layingSectionStart = r.Location + New SizeF(insulation, -xcorner.Height)
                End If
                If layingSectionEnd.Y < layingSectionStart.Y Then
                    Dim layingSectionInfill = New LayingSection(ServiceProvider,
                                                    "y",
                                                    layingSectionEnd,
                                                    layingSectionStart)
                    If layingSectionInfill.Length > INFILL_MIN_LENGTH Then
                        Dim infillStrategy = New InFillsHIT2Strategy(ServiceProvider, layingSectionInfill.Length)
                        layingSectionInfill.SubLayingSectionList(0).LayingStrategyList.Add(infillStrategy)
                        layingSectionInfill.Start()
                        list.Add(layingSectionInfill)
                    End If
                End If
            Next
        End If

        ' Returned as a read-only wrapper; the caller copies the entries with AddRange.
        Return list.AsReadOnly
    End Function

End Class
