' Builds the transport-anchor situation plan of a position: anchor markers, margin dimension lines
' and overall dimension lines. Init only stores the position, its special elements and its
' bearing. The drawing is built by Modify and by the calculation's Cleared and Calculated events,
' and each of these clears everything and rebuilds through CreateTransportAnchorElements. The
' shared _isCalculated flag, set by those events, decides whether the marker rectangles are drawn.
' Each rebuild ends by giving the dimension lines their colour bindings and recomputing the
' bounds.
Imports SellaVia.unvell.ReoGrid.DataFormat
Imports SellaVia.ViewGraphic
Imports SellaVia.Measurement
Imports Hardcodet.Util.Dependencies
Imports HIT.Contract
Imports HIT.Project
Imports FentaVan.Extensions
Imports System.Windows.Forms
Imports System.Drawing

Public Class TransportAnchorSituationPlan
    Inherits vp_PartPicture
    Implements IHITGraphic

    Private _Pos As HitPosition = Nothing
    Private _SpecialElements As HITSpecialElements
    Private _bearing As HitBearingBase

    ''' <summary>
    ''' The rebuild handlers are attached only when an ICalculation service is available. Without
    ''' one, only Modify redraws the plan.
    ''' </summary>
    Public Sub New(serviceContainer As IServiceProvider)
        MyBase.New()
        m_serviceContainer = serviceContainer.ThrowIfNull("serviceContainer")
        _HitSelection = m_serviceContainer.GetService(Of IHitSelection)()
        _Calculation = m_serviceContainer.GetService(Of ICalculation)()
        If _Calculation IsNot Nothing Then
            AddHandler _Calculation.Cleared, AddressOf Calculation_Cleared
            AddHandler _Calculation.Calculated, AddressOf Calculation_Calculated
        End If
    End Sub

    ''' <summary>
    ''' True in hand-placement mode. In that mode the margin dimension lines are neither hoverable
    ''' nor editable.
    ''' </summary>
    Protected ReadOnly Property IsMBControled As Boolean
        Get
            Return ProgramProperties.ProgramMode = EProgramMode.Handplacement
        End Get
    End Property

    ''' <summary>
    ''' Once a calculation has run, the placeholder anchor rectangles are left out and only the
    ''' dimension lines are drawn.
    ''' </summary>
    Private _isCalculated As Boolean = False

    Private Sub Calculation_Cleared(sender As Object, e As EventArgs)
        _isCalculated = False
        Clear()
        CreateTransportAnchorElements()
    End Sub

    Private Sub Calculation_Calculated(sender As Object, e As EventArgs)
        _isCalculated = True
        Clear()
        CreateTransportAnchorElements()
    End Sub

    ''' <summary>
    ''' Init draws nothing itself: it clears the plan, so the bounds come from an empty collection.
    ''' Elements first appear on the next Modify or calculation event.
    ''' </summary>
    Public Sub Init(ByVal position As HitPosition) Implements IHITGraphic.Init
        Clear()
        _Pos = position
        _SpecialElements = _Pos.SpecialElements

        _bearing = _Pos.Bearing.GetComponent(Of HIT.Project.HitBearingBase)
        SetBounds()
    End Sub

    Public Sub Modify(ByVal changedProperty As String) Implements IHITGraphic.Modify
        Clear()
        CreateTransportAnchorElements()
    End Sub


    Public Sub InitPrinting(specification As String) Implements IHITGraphic.InitPrinting
    End Sub

    Private ReadOnly m_serviceContainer As IServiceProvider
    Private ReadOnly m_bindings As New List(Of LambdaBinding)()
    Private _Calculation As ICalculation


    Private _HitSelection As IHitSelection

    ''' <summary>
    ''' Until Init has set _SpecialElements, the null-conditional check exits here, so an early
    ''' event draws nothing. Only steel bearings get parts. A geometry case other than the listed
    ''' strings adds no anchors, but colouring and bounds still run.
    ''' </summary>
    Private Sub CreateTransportAnchorElements()

        If _SpecialElements?.TransportAnchors Is Nothing OrElse
            _SpecialElements.TransportAnchors.TransportAnchors = False Then Exit Sub

        If _bearing.Piece = BearingPieceType.steel Then
            Select Case _Pos.Geometry.GeometryCase
                Case "Case2", "Case3", "Case6"
                    CreateTransportAnchorElementPartsCase2()
                Case "Case4"
                    CreateTransportAnchorElementPartsCase4()
                Case "Case5"
                    CreateTransportAnchorElementPartsCase5()
            End Select
        End If

        ' Only the margin lines created by AddDimensionLine are tagged and locked here.
        For Each t In Collection.OfType(Of TransportAnchorDimensionLine)()
            t.allowMouseOver = Not IsMBControled
            t.allowEdit = Not IsMBControled
            t.ID = "TA_DL_Margin"
        Next

        ' This runs after all parts have been added, so every dimension line of this rebuild gets
        ' a colour binding before the bounds are measured.
        setColorAndBinding()
        SetBounds()

    End Sub

    Private Sub AddDummyTransportAnchorElement(x As Double, y As Double,
        width As Double, len As Double, Optional rotation As Double = 0)

        ' The anchor is added before SetValue, and it is then rotated about its own insert point.
        ' A rotation of 0 leaves the length along y; 90 turns it.
        Dim ag = New TransportAnchorPlan(Viewport)
        MyBase.Add(ag)
        ag.SetValue(x, y, width, len)
        ag.Drive(ag.InsertPoint, rotation)
    End Sub

    Private Sub CreateTransportAnchorElementPartsCase2()

        Dim geom = DirectCast(_Pos.Geometry.GetComponent(Of CaseSlabGeomerie), Case2SlabGeometrie)
        Dim dyParts = 0.0
        Dim lastMargin As Double = 0.0


        ' cor is read in centimetres, so cor/100 is 0.08 m for HP insulation and 0.12 m otherwise.
        ' It is the anchor length and the gap between the slab edge and the margin line.
        Dim cor As Double = IIf(_Pos.GeneralStatements.InsulatingWidth = EInsulatingWidth.HP, 8, 12)
        Dim dy As Double = geom.L(Linear.m) + cor / 100
        If _Pos.SpecialElements.HTElements.HTElements Then
            dy += (New HTElementDimensionLine(Viewport)).Height
        End If

        ' Margins are cumulative: each part is placed its margin beyond the previous one. With
        ' L=2.0, non-HP insulation and margins 0.5 and 1.0, the anchors sit at x=0.5 and 1.5 on
        ' y=2.0, and the lines at y=2.12 run 0→0.5 and 0.5→1.5.
        For Each item As TransportAnchorPart In _Pos.SpecialElements.TransportAnchors.XTransportAnchorParts

            dyParts += item.Margin(Linear.m)
            If Not _isCalculated Then
                AddDummyTransportAnchorElement(dyParts, geom.L(Linear.m), item.Width(Linear.m), cor / 100, 90 - 90)
            End If
            AddDimensionLine(dyParts, dy, lastMargin, dy,
                item)
            lastMargin = dyParts
        Next item
        ' The closing line runs from the slab width B back to the last anchor, two line heights
        ' above the margin lines, so it shows the remaining distance.
        If _Pos.SpecialElements.TransportAnchors.XTransportAnchorParts.Count > 0 Then
            Dim dl = New vp_Dimensional_Line(Viewport)
            MyBase.Add(dl)
            dl.SetValue(geom.B(Linear.m), dy + 2 * dl.Height, lastMargin, dy + 2 * dl.Height, String.Empty)
        End If
    End Sub

    Private Sub CreateTransportAnchorElementPartsCase4()

        Dim geom = DirectCast(_Pos.Geometry.GetComponent(Of CaseSlabGeomerie), Case4SlabGeometrie)
        Dim dyParts = 0.0
        Dim lastMargin As Double = 0.0

        Dim cor As Double = IIf(_Pos.GeneralStatements.InsulatingWidth = EInsulatingWidth.HP, 8, 12)
        Dim dy As Double = geom.L(Linear.m) + cor / 100
        ' The height is fetched every time because the Y pass reuses it as a left offset.
        Dim hteLen As Double = (New HTElementDimensionLine(Viewport)).Height
        If _Pos.SpecialElements.HTElements.HTElements Then
            dy += hteLen
        End If

        For Each item As TransportAnchorPart In _Pos.SpecialElements.TransportAnchors.XTransportAnchorParts

            dyParts += item.Margin(Linear.m)
            If Not _isCalculated Then
                AddDummyTransportAnchorElement(dyParts, geom.L(Linear.m), item.Width(Linear.m), cor / 100, 90 - 90)
            End If
            AddDimensionLine(dyParts, dy, lastMargin, dy,
                item)
            lastMargin = dyParts
        Next item
        If _Pos.SpecialElements.TransportAnchors.XTransportAnchorParts.Count > 0 Then
            Dim dl = New vp_Dimensional_Line(Viewport)
            MyBase.Add(dl)
            dl.SetValue(geom.B(Linear.m), dy + 2 * dl.Height, lastMargin, dy + 2 * dl.Height, String.Empty)
        End If

        'Y
        dyParts = 0
        lastMargin = 0
        ' The Y pass runs along the left edge at x=0, with anchors turned 90 degrees. Its margin
        ' lines stand at x=0, or at -hteLen when HT elements are present.
        For Each item As TransportAnchorPart In _Pos.SpecialElements.TransportAnchors.YTransportAnchorParts

            dyParts += item.Margin(Linear.m)
            If Not _isCalculated Then
                AddDummyTransportAnchorElement(0, dyParts, item.Width(Linear.m), cor / 100, 90)
            End If
            AddDimensionLine(IIf(_Pos.SpecialElements.HTElements.HTElements, -hteLen, 0),
                             dyParts, IIf(_Pos.SpecialElements.HTElements.HTElements, -hteLen, 0), lastMargin,
                             item)

            lastMargin = dyParts
        Next item
        If _Pos.SpecialElements.TransportAnchors.YTransportAnchorParts.Count > 0 Then
            Dim dl = New vp_Dimensional_Line(Viewport)
            MyBase.Add(dl)
            ' The closing Y line sits two line heights left of the edge, plus the HT height if
            ' needed. It runs from the slab length L down to the last anchor.
            Dim dy1 As Double = -2 * dl.Height
            If _Pos.SpecialElements.HTElements.HTElements Then
                dy1 -= hteLen
            End If
            dl.SetValue(dy1, geom.L(Linear.m), dy1, lastMargin, String.Empty)
        End If

    End Sub


    Private Sub CreateTransportAnchorElementPartsCase5()

        Dim geom = DirectCast(_Pos.Geometry.GetComponent(Of CaseSlabGeomerie), Case5SlabGeometrie)
        Dim dyParts = 0.0
        Dim lastMargin As Double = 0.0

        ' Unlike cases 2 and 4, no cor gap is added here. The X lines sit on Lky, and the Y lines
        ' sit on B-Lkx, shifted only by the HT height. No closing lines are drawn in this case.
        Dim distHTElements As Double = IIf(_Pos.SpecialElements.HTElements.HTElements, (New HTElementDimensionLine(Viewport)).Height, 0)

        'X
        For Each item As TransportAnchorPart In _Pos.SpecialElements.TransportAnchors.XTransportAnchorParts

            Dim cor As Double = IIf(_Pos.GeneralStatements.InsulatingWidth = EInsulatingWidth.HP, 8, 12)

            dyParts += item.Margin(Linear.m)
            If Not _isCalculated Then
                AddDummyTransportAnchorElement(
                        dyParts, geom.Lky(Linear.m), item.Width(Linear.m), cor / 100, 90 - 90)
            End If
            AddDimensionLine(
                dyParts, geom.Lky(Linear.m) + distHTElements, lastMargin, geom.Lky(Linear.m) + distHTElements,
                item)
            lastMargin = dyParts
        Next item
        ' The Y margins count from Lky, not from zero. With Lky=1.0 and a margin of 0.3, the first
        ' anchor sits at y=1.3 and its line runs from 1.3 back to 1.0.
        dyParts = geom.Lky(Linear.m)
        lastMargin = geom.Lky(Linear.m)
        For Each item As TransportAnchorPart In _Pos.SpecialElements.TransportAnchors.YTransportAnchorParts

            Dim cor As Double = IIf(_Pos.GeneralStatements.InsulatingWidth = EInsulatingWidth.HP, 8, 12)

            dyParts += item.Margin(Linear.m)
            If Not _isCalculated Then
                AddDummyTransportAnchorElement(
                        geom.B(Linear.m) - geom.Lkx(Linear.m), dyParts, item.Width(Linear.m), cor / 100, 90)
            End If
            AddDimensionLine(
                geom.B(Linear.m) - geom.Lkx(Linear.m) - distHTElements, dyParts, geom.B(Linear.m) - geom.Lkx(Linear.m) - distHTElements, lastMargin,
                item)
            lastMargin = dyParts
        Next item

    End Sub


    Private Function AddDimensionLine(ByVal startX As Double, ByVal startY As Double, ByVal endX As Double, ByVal endY As Double, Optional part As TransportAnchorPart = Nothing) As TransportAnchorDimensionLine
        Return AddDimensionLine(New System.Windows.Point(startX, startY), New System.Windows.Point(endX, endY), part)
    End Function
    Private Function AddDimensionLine(ByVal startPoint As System.Windows.Point, ByVal endPoint As System.Windows.Point, Optional part As TransportAnchorPart = Nothing) As TransportAnchorDimensionLine

        ' Tag carries the anchor part that this margin belongs to.
        Dim dl = New TransportAnchorDimensionLine(Viewport) With {.Tag = part}
        MyBase.Add(dl)

        Dim vector = startPoint - endPoint
        ' Start above end means the line runs downward. Case 4 Y lines run upward for positive
        ' margins, and horizontal lines count as not up.
        Dim lastIsUp = vector.Y > 0

        Dim bearing As HitBearingBase = CType(_Pos.Bearing.GetComponent(Of HIT.Project.HitBearingBase), HIT.Project.HitBearingBase)
        Dim dxdy = 0.0
        ' Steel bearings always get an offset of two line heights. Otherwise the offset applies
        ' only when the notch on the relevant side exceeds 1 mm, and cases 4 and 5 pick opposite
        ' sides for the same direction.
        If bearing.Piece = BearingPieceType.steel Then
            dxdy = dl.Height * 2
        Else


            Select Case _Pos.Geometry.GeometryCase
                Case "Case2", "Case3", "Case6"
                    If Not (bearing.NotchStart(Linear.mm) > 1 Or bearing.NotchEnd(Linear.mm) > 1) Then Exit Select
                    dxdy = dl.Height * 2
                Case "Case4"

                    If Not ((Not lastIsUp AndAlso bearing.NotchEnd(Linear.mm) > 1) Or (lastIsUp AndAlso bearing.NotchStart(Linear.mm) > 1)) Then Exit Select
                    dxdy = dl.Height * 2

                Case "Case5"
                    If Not ((lastIsUp AndAlso bearing.NotchEnd(Linear.mm) > 1) Or (Not lastIsUp AndAlso bearing.NotchStart(Linear.mm) > 1)) Then Exit Select
                    dxdy = dl.Height * 2
            End Select
        End If

        ' A horizontal line is shifted up, and any other line is shifted left. With a line height
        ' of 0.05, a line at y=2.12 is drawn at y=2.22.
        If vector.Y = 0 Then
            dl.SetValue(startPoint.X, startPoint.Y + dxdy, endPoint.X, endPoint.Y + dxdy, String.Empty)
        Else
            dl.SetValue(startPoint.X - dxdy, startPoint.Y, endPoint.X - dxdy, endPoint.Y, String.Empty)
        End If
        Return dl

    End Function

    ''' <summary>
    ''' Same union of child bounds as the anchor graphic. A child (0,0,1,1) with a child (2,-1,1,1)
    ''' gives X=0, Y=-1, Width=3, Height=2.
    ''' </summary>
    Protected Overrides Sub SetBounds()
        If Collection.Count = 0 Then
            mBounds.X = 0
            mBounds.Y = 0
            mBounds.Width = 0
            mBounds.Height = 0
            Exit Sub
        End If

        mBounds.X = Collection(0).Bounds.X
        mBounds.Y = Collection(0).Bounds.Y
        Dim max_X As Double = mBounds.X
        Dim max_Y As Double = mBounds.Y
        For i As Integer = 0 To Collection.Count - 1
            With Collection.Item(i)
                mBounds.X = Math.Min(.Bounds.X, mBounds.X)
                mBounds.Y = Math.Min(.Bounds.Y, mBounds.Y)
                max_X = Math.Max(.Bounds.X + .Bounds.Width, max_X)
                max_Y = Math.Max(.Bounds.Y + .Bounds.Height, max_Y)
            End With
        Next
        mBounds.Width = max_X - mBounds.X
        mBounds.Height = max_Y - mBounds.Y

    End Sub

#Region "Color and Binding"
    Private Sub setColorAndBinding()

        ' The old bindings are disposed first, so bindings to lines removed by Clear do not pile
        ' up across rebuilds.
        m_bindings.ForEach(Sub(b) b.Dispose())
        m_bindings.Clear()

        'Colors setzen
        Dim colService As ColorProxyController = m_serviceContainer.GetService(Of ColorProxyController)()
        ' Without the colour service, the lines keep their default colour and no bindings remain.
        If Object.ReferenceEquals(colService, Nothing) Then Exit Sub
        For i As Integer = 0 To Collection.Count - 1
            With Collection.Item(i)
                If GetType(vp_Dimensional_Line).IsAssignableFrom(.GetType) Then
                    Dim dl = CType(Collection.Item(i), vp_Dimensional_Line)
                    ' The colour is assigned now for the initial value. The binding is kept so
                    ' that the next rebuild can dispose it.
                    dl.LineColor = colService.DimensionLineColor

                    ' bind
                    Dim binding = LambdaBinding.BindOneWay(Of Color)(Function() colService.DimensionLineColor, Function() dl.LineColor)
                    m_bindings.Add(binding)
                End If
            End With
        Next

    End Sub

#End Region

End Class
