' Turns the project's FEM bearing list and the loggia slab geometry into a list of laying
' sections, each with a strategy that picks elements along one bearing edge or fills a gap.
' GetLayingSelectionList reads the model into Pos and _Geo, prepares the HT and TA elements, then
' branches on the bearing piece type. For a one-piece bearing it lays Bearing(0) along the x edge
' and Bearing(1) and Bearing(2) along the left and right y edges. For a multi-piece bearing it
' walks the supported x parts, then the left y parts, then the right y parts, consuming FEM
' bearings in that order. The element wishes for the right side depend on what the left side
' actually laid.
Imports SellaVia.Measurement
Imports SellaVia.Measurement.Linear
Imports FentaVan.Extensions
Imports SellaVia.Common
Imports SellaVia.FEM
Imports System.Drawing
Imports System.Text.RegularExpressions
Imports HIT.Contract

Public Class Case3HIT2Selection
    Inherits CaseHIT2SelectionBase
    Implements ICaseSelection

    ''' <summary>
    ''' Shortest gap, in the geometry's millimetre units, that still gets an infill section; it also
    ''' sets the tolerance for corner checks in GenerateMultiPieceBearingInfills.
    ''' </summary>
    Private Const INFILL_MIN_LENGTH As Double = 40.0

    ''' <summary>
    ''' Slab geometry component of the current model; set in GetLayingSelectionList, so every
    ''' Generate method depends on that call having run first.
    ''' </summary>
    Private _Geo As HIT.Project.Case3SlabGeometrie
    ''' <summary>
    ''' Current model position, set together with _Geo; supplies the bearing data and the general
    ''' statements that switch infills and waste optimisation.
    ''' </summary>
    Private Pos As HIT.Project.HitPosition

    ''' <summary>
    ''' VB runs field initialisers after the MyBase.New call returns, so this picks up the provider
    ''' the base constructor stored.
    ''' </summary>
    Private ReadOnly _serviceContainer As IServiceProvider = m_ServiceProvider ' set after MyBase.New
    Public Sub New(serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    ''' <summary>
    ''' Width reserved for a corner infill: 50 only when infills between bearings and edge infills
    ''' are both enabled, otherwise 0, so the notch clamps and corner offsets vanish when corners
    ''' are not filled.
    ''' </summary>
    Public ReadOnly Property InfillCornerLength As Double
        Get
            ' IIf returns Object; the boxed Integer 50 or 0 is converted to Double on return.
            Return IIf(Pos.GeneralStatements.ArrangeInfillsBetweenBearings AndAlso Pos.GeneralStatements.UseEdgeInfills, 50, 0)
        End Get
    End Property

    ''' <summary>
    ''' Entry point. Returns Nothing when the FEM bearing list is empty, otherwise a new list built
    ''' on each call, so results from an earlier call are dropped.
    ''' </summary>
    Public Function GetLayingSelectionList() As List(Of HIT.Contract.ILayingSection) Implements ICaseSelection.GetLayingSelectionList
        If FemBearingList.GetInstance().Bearing.Count < 1 Then
            Return Nothing
        End If
        ' Fresh list on each call; the Generate methods append to it rather than returning their
        ' own.
        m_LayingSelectionList = New List(Of ILayingSection)
        Dim iViewController As IViewController = _serviceContainer.GetService(Of IViewController)()
        ' The view controller's model is cast to HitPosition; both Pos and _Geo come from it
        ' before any section is built.
        Pos = CType(CType(iViewController, IController).Model, HIT.Project.HitPosition)
        _Geo = CType(CType(iViewController, IController).Model, HIT.Project.HitPosition).Geometry.GetComponent(Of HIT.Project.Case3SlabGeometrie)()

        ' HT and TA elements must exist before the strategies are created, because the x-edge
        ' strategies receive m_HTElements.
        CreateHTElements()
        CreateTAElements()

        ' Only OnePiece takes the single-bearing path; every other piece type goes through the
        ' multi-piece path.
        If Me.BearingPiece = HIT.Project.BearingPieceType.OnePiece Then
            ' Generate the BearingSectionList for the one piece bearing definition
            GenerateOnePieceBearing()
        Else
            GenerateMultiPieceBearing()
        End If

        Return m_LayingSelectionList
    End Function


    ''' <summary>
    ''' Pre-camber is always 0 for this case.
    ''' </summary>
    Public Function GetPreCamber() As Double Implements ICaseSelection.GetPreCamber
        Return 0
    End Function


    ''' <summary>
    ''' Lays the x edge first, then both y sides; the y sides use Bearing(1) and Bearing(2), so the
    ''' FEM list must hold at least three bearings.
    ''' </summary>
    Protected Sub GenerateOnePieceBearing()
        OnePieceParallelXDirection()
        OnePiecePointSupportLeftRigth()
    End Sub

    ''' <summary>
    ''' Lays the single x-direction bearing along y = L between the two notches, with optional edge
    ''' infills in the notches.
    ''' </summary>
    Private Sub OnePieceParallelXDirection()
        Dim BearingData As HIT.Project.HitBearingCase3 = Pos.Bearing.GetComponent(Of HIT.Project.HitBearingBase)()

        ' Notch widths at both ends, read in mm, mark where the laid bearing starts and stops
        ' along the x edge.
        Dim nLeft As Double = BearingData.NotchStart(mm)
        Dim nRight As Double = BearingData.NotchEnd(mm)

        ' A notch narrower than the corner reservation is widened to it and gets no edge infill.
        ' For example, with InfillCornerLength 50 and NotchStart 30, nLeft becomes 50 and the
        ' bearing starts at x = 50. A notch of 200 with infills enabled keeps nLeft = 200 and gets
        ' an infill section from x = 0 to 200.
        If (nLeft < Me.InfillCornerLength) Then
            nLeft = Me.InfillCornerLength
        ElseIf (Pos.GeneralStatements.ArrangeInfillsBetweenBearings) Then
            ' Edge-Infills at left edge
            Dim lsEdgeInLeft As LayingSection = New LayingSection(_serviceContainer, "x", New PointF(0, CSng(_Geo.L(mm))), New PointF(CSng(nLeft), CSng(_Geo.L(mm))))
            ' A zero-length notch adds no section.
            If lsEdgeInLeft.Length > 0 Then
                Dim sEdgeInLeft As InFillsHIT2Strategy = New InFillsHIT2Strategy(_serviceContainer, lsEdgeInLeft.Length)
                lsEdgeInLeft.SubLayingSectionList(0).LayingStrategyList.Add(sEdgeInLeft)
                lsEdgeInLeft.Start()
                m_LayingSelectionList.Add(lsEdgeInLeft)
            End If
        End If

        ' Same rule mirrored at the right end; the infill runs from B − nRight to B along y = L.
        If (nRight < Me.InfillCornerLength) Then
            nRight = Me.InfillCornerLength
        ElseIf (Pos.GeneralStatements.ArrangeInfillsBetweenBearings) Then
            ' Edge-Infills at right edge. No EdgeInFills at left side of right edge bearing!
            Dim lsEdgeInRight As LayingSection = New LayingSection(_serviceContainer, "x", New PointF(CSng(_Geo.B(mm) - nRight), CSng(_Geo.L(mm))), New PointF(CSng(_Geo.B(mm)), CSng(_Geo.L(mm))))
            If lsEdgeInRight.Length > 0 Then
                Dim sEdgeInRight As InFillsHIT2Strategy = New InFillsHIT2Strategy(_serviceContainer, lsEdgeInRight.Length)
                lsEdgeInRight.SubLayingSectionList(0).LayingStrategyList.Add(sEdgeInRight)
                lsEdgeInRight.Start()
                m_LayingSelectionList.Add(lsEdgeInRight)
            End If
        End If

        ' The main section spans the slab width minus both notches, for example from 200 to 2800
        ' on a 3000 wide slab with notches of 200.
        Dim ls As LayingSection = New LayingSection(_serviceContainer, "x", New PointF(CSng(nLeft), CSng(_Geo.L(mm))), New PointF(CSng(_Geo.B(mm) - nRight), CSng(_Geo.L(mm))))
        Dim s As HIT.Contract.ILayingSectionStrategy = Nothing
        ' FEM node coordinates are scaled by 1000 to match the geometry read in mm. The offset
        ' centres the laid length on the FEM bearing: a bearing of l = 2.0 gives 2000, and with
        ' ls.Length 1800 the offset is (2000 − 1800) / 2 = 100.
        Dim SFEM As GeoFEMSynchronization = New GeoFEMSynchronization(New StartEndValue(ls.SubLayingSectionList(0).xStart, ls.SubLayingSectionList(0).xEnd), New StartEndValue(FemBearingList.GetInstance.Bearing(0).StartNode.X * 1000, FemBearingList.GetInstance.Bearing(0).EndNode.X * 1000), New PointF(CSng((FemBearingList.GetInstance.Bearing(0).l * 1000 - ls.Length) / 2), 0))
        ' Bearings longer than maxLengthOfPointSupport get a moment/shear-based line arrangement;
        ' shorter ones are treated as a point support.
        If FemBearingList.GetInstance.Bearing(0).l * 1000 > HitSelection.maxLengthOfPointSupport Then
            s = New FemHIT2AbsMaxMVPartialElementArrangementLayingSectionStrategy(_serviceContainer, FemBearingList.GetInstance.Bearing(0), SFEM, True, True, ls, False) With {.HTElements = Me.m_HTElements}
        Else
            s = New FemHit2PointSupportStratgy(_serviceContainer, FemBearingList.GetInstance.Bearing(0), SFEM) With {.HTElements = Me.m_HTElements}
        End If
        Dim slab As HIT.Project.Case2SlabGeometrie = Pos.Geometry.GetComponent(Of HIT.Project.Case2SlabGeometrie)()
        ' The height offset and width come from the x-parallel bearing data. Concrete cover comes
        ' from the Case2 slab component cast to the common slab base.
        s.BearingProperties = New BearingProperties(BearingData.HeightOffsetParallelToX.OffsetType, BearingData.HeightOffsetParallelToX.Width(mm), CType(slab, HIT.Project.CaseSlabGeomerie).nomC(mm))
        ls.SubLayingSectionList(0).LayingStrategyList.Add(s)


        ' Start runs the strategies and fills the section's element list. PostCheckHTElements
        ' receives the section only after Start has run.
        ls.Start()
        m_LayingSelectionList.Add(ls)
        PostCheckHTElements(ls)
    End Sub

    ''' <summary>
    ''' Lays the left (Bearing(1)) and right (Bearing(2)) y-edge bearings, each BearingSideLength
    ''' long from Lk, plus optional corner and edge infills above them.
    ''' </summary>
    Private Sub OnePiecePointSupportLeftRigth()
        Dim ls As LayingSection = Nothing
        Dim ls2 As LayingSection = Nothing
        ' Lb is overwritten below by the bearing side length in mm, so 500 is never used for
        ' laying.
        Dim Lb As Single = 500.0
        Dim iHDatabase As HIT.Contract.IHitDataBase = _serviceContainer.GetService(Of HIT.Contract.IHitDataBase)

        Lb = CType(Pos.Bearing.GetComponent(Of HIT.Project.HitBearingCase3), HIT.Project.HitBearingCase3).BearingSideLength(mm)
        ' Side offset beyond the slab edge: 80, or 120 for the SP insulating width. The right
        ' column sits at x = B + NoCsbLength.
        Dim NoCsbLength As Double = 80
        If (Pos.GeneralStatements.InsulatingWidth = EInsulatingWidth.SP) Then
            NoCsbLength = 120
        End If
        ' Element type wishes as regex patterns. Each pattern has a joint width of HP or SP, one
        ' of four types, a two-digit QS and a two-digit CSB. The first pattern needs CSB 00; the
        ' second needs CSB 01 to 99.
        Dim NoHP2CSB As New List(Of String)
        NoHP2CSB.Add("^HIT-(?<JointWidth>HP|SP) (?<Type>ZV|ZD|ZVX|ZDX)-(?<QS>\d\d)(?<CSB>00)")
        NoHP2CSB.Add("^HIT-(?<JointWidth>HP|SP) (?<Type>ZV|ZD|ZVX|ZDX)-(?<QS>\d\d)(?<CSB>(([1-9][0-9])|(0[1-9])))")

        ' When the slab width exceeds half the joint length for the insulating width, only the CSB
        ' 00 pattern is kept. An unknown insulating width yields NaN, the comparison is False, and
        ' both patterns stay.
        If _Geo.B(m) > Me.getNoCsbLength Then
            NoHP2CSB.RemoveAt(1)
        End If
        ' Comma-separated HIT1 types the wish strategy may fall back to; the right side may narrow
        ' this after the left side is laid.
        Dim sTypeHIT1 As String = "VT, BQZ, BQ"


        ' Left column at x = 0, running from Lk to Lk + Lb along y.
        ls = New LayingSection(_serviceContainer, "y", New PointF(0, CSng(_Geo.Lk(mm))), New PointF(0, Lb + CSng(_Geo.Lk(mm))))
        Dim SSFEM As GeoFEMSynchronization = New GeoFEMSynchronization(New StartEndValue(ls.SubLayingSectionList(0).xStart, ls.SubLayingSectionList(0).xEnd))
        Dim iStrat As HIT.Contract.ILayingSectionStrategy
        ' A side length of exactly 333 selects a dedicated strategy that takes no HIT1 type list.
        ' Lb is a Single, so this is an exact equality test.
        If (Lb = 333) Then
            iStrat = New FemHit2PointSupportElementWishStrategy333(_serviceContainer, FemBearingList.GetInstance.Bearing(1), SSFEM, NoHP2CSB) With {.SpecialSortOrder = ESpecialSortOrder.Location}
        Else
            iStrat = New FemHit2PointSupportElementWishStratgy(_serviceContainer, FemBearingList.GetInstance.Bearing(1), SSFEM, NoHP2CSB, sTypeHIT1) With {.SpecialSortOrder = ESpecialSortOrder.Location}
        End If
        Dim slab As HIT.Project.Case2SlabGeometrie = Pos.Geometry.GetComponent(Of HIT.Project.Case2SlabGeometrie)()
        ' Side bearings carry no height offset; the cover is the slab's y-direction value.
        iStrat.BearingProperties = New BearingProperties(HeightOffsetType.NoOffset, 0.0, CType(slab, HIT.Project.CaseSlabGeomerie).nomCy(mm))
        ls.SubLayingSectionList(0).LayingStrategyList.Add(iStrat)

        Dim iView As IViewController = _serviceContainer.GetService(Of IViewController)()
        ' When waste optimisation is Endless and custom fit is requested at loggia sides, the
        ' model is switched to CustomFit only for this Start and then set back to Endless. The
        ' view's previous Enabled state is saved and restored, not forced to True.
        If (Pos.GeneralStatements.UsableElements.ElementsCuttingWasteOptimization = HIT.Project.EElementsCuttingWasteOptimization.Endless AndAlso Pos.GeneralStatements.UsableElements.CustomFitAtLoggiaSides = True) Then
            Dim bEnable As Boolean = iView.Enabled
            iView.Enabled = False
            Pos.GeneralStatements.UsableElements.ElementsCuttingWasteOptimization = HIT.Project.EElementsCuttingWasteOptimization.CustomFit
            ls.Start()
            Pos.GeneralStatements.UsableElements.ElementsCuttingWasteOptimization = HIT.Project.EElementsCuttingWasteOptimization.Endless
            iView.Enabled = bEnable
        Else
            ls.Start()
        End If

        If IsNothing(ls) Then
            ls = New LayingSection(_serviceContainer, "y", New PointF(0, CSng(_Geo.Lk(mm))), New PointF(0, Lb + CSng(_Geo.Lk(mm))))
        End If
        ' The left section is added even when it laid no elements, because later steps read its
        ' length and first element.
        Me.m_LayingSelectionList.Add(ls)

        ' INFILLS
        If (Pos.GeneralStatements.ArrangeInfillsBetweenBearings) Then

            ' The left infill stops at cornerEndPoint.Y: at L − InfillCornerLength when a corner
            ' infill is laid, otherwise at L + NoCsbLength.
            Dim cornerEndPoint As PointF
            ' INFILLS at corners LEFT side
            If (Pos.GeneralStatements.UseEdgeInfills) Then
                ' The corner section runs diagonally from (InfillCornerLength, L + NoCsbLength) to
                ' (−NoCsbLength, L − InfillCornerLength). Its strategy length is their sum, for
                ' example 80 + 50 = 130.
                cornerEndPoint = New PointF(CSng(-NoCsbLength), CSng(_Geo.L(mm) - Me.InfillCornerLength))
                Dim cor As LayingSection = New LayingSection(_serviceContainer, "ECK", New PointF(Me.InfillCornerLength, CSng(_Geo.L(mm) + NoCsbLength)), cornerEndPoint)
                ' −180 degrees orients the left corner piece; the right corner below uses 90.
                Dim strat As InFillsCornerHIT2Strategy = New InFillsCornerHIT2Strategy(_serviceContainer, NoCsbLength + Me.InfillCornerLength) With {.Angel = Degree.Create(-180)}
                cor.SubLayingSectionList(0).LayingStrategyList.Add(strat)
                cor.Start()
                Me.m_LayingSelectionList.Add(cor)
            Else
                cornerEndPoint = New PointF(CSng(-NoCsbLength), CSng(_Geo.L(mm) + NoCsbLength))
            End If

            ' Fills the left edge from the end of the laid bearing up to the corner. For example,
            ' with Lk 100, ls.Length 500 and L 2000 with edge infills, this runs from 600 to 1950.
            Dim ls2IFLeft As LayingSection = New LayingSection(_serviceContainer, "y", New PointF(0, CSng(_Geo.Lk(mm) + ls.Length)), New PointF(0, CSng(cornerEndPoint.Y)))
            Dim InFillStrategyLeft As InFillsHIT2Strategy = New InFillsHIT2Strategy(_serviceContainer, ls2IFLeft.Length)
            ls2IFLeft.SubLayingSectionList(0).LayingStrategyList.Add(InFillStrategyLeft)
            ls2IFLeft.Start()
            Me.m_LayingSelectionList.Add(ls2IFLeft)
        End If

        Dim NoCSB2HP2CSB As List(Of String)
        Dim hitSortOrder As ESpecialSortOrder

        ' Only the first element laid on the left is tested. If it carries a non-zero CSB or
        ' matches the BQ pattern, the right side may use only CSB 00 and the HIT1 types VT and
        ' BQZ, sorted by location.
        If (ls.ElementList.Count > 0) AndAlso
            (Regex.Match(ls.ElementList(0).Element.Type, "^HIT-(?<JointWidth>HP|SP) (?<Type>ZV|ZD|ZVX|ZDX)-(?<QS>\d\d)(?<CSB>(([1-9][0-9])|(0[1-9])))").Success OrElse
            Regex.Match(ls.ElementList(0).Element.Type, "^HIT-±?A?B?BQ-").Success) Then
            NoCSB2HP2CSB = New List(Of String)
            NoCSB2HP2CSB.Add("^HIT-(?<JointWidth>HP|SP) (?<Type>ZV|ZD|ZVX|ZDX)-(?<QS>\d\d)(?<CSB>00)")
            sTypeHIT1 = "VT, BQZ"
            hitSortOrder = ESpecialSortOrder.Location
        Else
            ' Otherwise the right side lists the non-zero CSB pattern first, drops it for wide
            ' slabs, and keeps the default sort order.
            NoCSB2HP2CSB = New List(Of String)
            NoCSB2HP2CSB.Add("^HIT-(?<JointWidth>HP|SP) (?<Type>ZV|ZD|ZVX|ZDX)-(?<QS>\d\d)(?<CSB>(([1-9][0-9])|(0[1-9])))")
            NoCSB2HP2CSB.Add("^HIT-(?<JointWidth>HP|SP) (?<Type>ZV|ZD|ZVX|ZDX)-(?<QS>\d\d)(?<CSB>00)")
            If _Geo.B(m) > Me.getNoCsbLength Then
                NoCSB2HP2CSB.RemoveAt(0)
            End If
            sTypeHIT1 = "VT, BQ"
            hitSortOrder = ESpecialSortOrder.NONE
        End If

        'COL 2
        ls2 = New LayingSection(_serviceContainer, "-y", New PointF(CSng(_Geo.B(mm) + NoCsbLength), CSng(_Geo.Lk(mm))), New PointF(CSng(_Geo.B(mm) + NoCsbLength), Lb + CSng(_Geo.Lk(mm))))
        ' Right column at x = B + NoCsbLength, laid in the "-y" direction with its own
        ' synchronisation range.
        SSFEM = New GeoFEMSynchronization(New StartEndValue(ls2.SubLayingSectionList(0).xStart, ls2.SubLayingSectionList(0).xEnd))

        ' Same 333 rule as the left side, now with the wishes derived from the left result and the
        ' chosen sort order.
        If (Lb = 333) Then
            iStrat = New FemHit2PointSupportElementWishStrategy333(_serviceContainer, FemBearingList.GetInstance.Bearing(2), SSFEM, NoCSB2HP2CSB) With {.SpecialSortOrder = hitSortOrder}
        Else
            iStrat = New FemHit2PointSupportElementWishStratgy(_serviceContainer, FemBearingList.GetInstance.Bearing(2), SSFEM, NoCSB2HP2CSB, sTypeHIT1) With {.SpecialSortOrder = hitSortOrder}
        End If
        ' Reuses the slab component read for the left side.
        iStrat.BearingProperties = New BearingProperties(HeightOffsetType.NoOffset, 0.0, CType(slab, HIT.Project.CaseSlabGeomerie).nomCy(mm))
        ls2.SubLayingSectionList(0).LayingStrategyList.Add(iStrat)


        ' Same temporary CustomFit switch as on the left side, applied to the right column's
        ' Start.
        If (Pos.GeneralStatements.UsableElements.ElementsCuttingWasteOptimization = HIT.Project.EElementsCuttingWasteOptimization.Endless AndAlso Pos.GeneralStatements.UsableElements.CustomFitAtLoggiaSides = True) Then
            Dim bEnable As Boolean = iView.Enabled
            iView.Enabled = False
            Pos.GeneralStatements.UsableElements.ElementsCuttingWasteOptimization = HIT.Project.EElementsCuttingWasteOptimization.CustomFit
            ls2.Start()
            Pos.GeneralStatements.UsableElements.ElementsCuttingWasteOptimization = HIT.Project.EElementsCuttingWasteOptimization.Endless
            iView.Enabled = bEnable
        Else
            ls2.Start()
        End If

        ' Lb grows by 100 here, after both columns are already laid.
        Lb += 100
        If IsNothing(ls2) Then
            ls2 = New LayingSection(_serviceContainer, "y", New PointF(CSng(_Geo.B(mm) + NoCsbLength), CSng(_Geo.Lk(mm))), New PointF(CSng(_Geo.B(mm) + NoCsbLength), Lb + CSng(_Geo.Lk(mm))))
        End If
        ' The right column is added whether or not it laid any elements.
        Me.m_LayingSelectionList.Add(ls2)

        ' Right-side counterpart of the left infills; the corner infill is mirrored about the slab
        ' width.
        If (Pos.GeneralStatements.ArrangeInfillsBetweenBearings) Then

            ' INFILLS at corners RIGHT side
            Dim cornerStartPoint As PointF
            If (Pos.GeneralStatements.UseEdgeInfills) Then
                ' The corner runs from (B + NoCsbLength, L − InfillCornerLength) to (B −
                ' InfillCornerLength, L + NoCsbLength).
                cornerStartPoint = New PointF(CSng(_Geo.B(mm) + NoCsbLength), CSng(_Geo.L(mm) - Me.InfillCornerLength))
                Dim cor As LayingSection = New LayingSection(_serviceContainer, "ECK", cornerStartPoint, New PointF(CSng(_Geo.B(mm) - Me.InfillCornerLength), CSng(_Geo.L(mm) + NoCsbLength)))
                Dim strat As InFillsCornerHIT2Strategy = New InFillsCornerHIT2Strategy(_serviceContainer, NoCsbLength + Me.InfillCornerLength) With {.Angel = Degree.Create(90)}
                cor.SubLayingSectionList(0).LayingStrategyList.Add(strat)
                cor.Start()
                Me.m_LayingSelectionList.Add(cor)
            Else
                ' Without edge infills, the right infill reaches the outer corner at L +
                ' NoCsbLength.
                cornerStartPoint = New PointF(CSng(_Geo.B(mm) + NoCsbLength), CSng(_Geo.L(mm) + NoCsbLength))
            End If
            ' Starts at Lk + ls.Length, where the left section's laid length ends, and runs up to
            ' cornerStartPoint along the right column.
            Dim ls2IFRight As LayingSection = New LayingSection(_serviceContainer, "y", New PointF(CSng(_Geo.B(mm) + NoCsbLength), CSng(_Geo.Lk(mm) + ls.Length)), cornerStartPoint)
            Dim InFillStrategyRight As InFillsHIT2Strategy = New InFillsHIT2Strategy(_serviceContainer, ls2IFRight.Length)
            ls2IFRight.SubLayingSectionList(0).LayingStrategyList.Add(InFillStrategyRight)
            ls2IFRight.Start()
            Me.m_LayingSelectionList.Add(ls2IFRight)
        End If
    End Sub

    ''' <summary>
    ''' Lays every supported bearing part and the HT/TA sections, then the left and right y sides.
    ''' If the y sides mix element main types, it relays them with fixed HIT1 types, then adds gap
    ''' infills.
    ''' </summary>
    Protected Sub GenerateMultiPieceBearing()
        Dim BearingData As HIT.Project.HitBearingCase3 = Pos.Bearing.GetComponent(Of HIT.Project.HitBearingBase)()

        ' Advanced by reference through the generators so that each supported part takes the next
        ' FEM bearing: x parts first, then left y, then right y.
        Dim LeftBearingStartIndex As Integer = -1

        ' After this call the index points at the last FEM bearing used by the x parts, or stays
        ' −1 when none are supported.
        Dim x = GenerateMultiPieceBearingX(BearingData, LeftBearingStartIndex)
        m_LayingSelectionList.AddRange(x)

        ' HT and TA sections are added between the x sections and the y sides, so they lie before
        ' the recorded start index and are not part of the main type check.
        CreateHTLayingSections()
        CreateTALayingSections()

        ' Marks where the y-side sections begin in the list. The consistency check and the relay
        ' remove only entries from here on.
        Dim iLayingSelectionListStartIndex As Integer = m_LayingSelectionList.Count
        ' Saved so a relay can restart the left side on the same FEM bearings.
        Dim leftYStartIndex As Integer = LeftBearingStartIndex

        ' EleWishHIT2Typs
        Dim NoHP2CSB As New List(Of String)
        ' Same CSB 00 and non-zero CSB patterns as in the one-piece case, with CSB 00 listed
        ' first.
        NoHP2CSB.Add("^HIT-(?<JointWidth>HP|SP) (?<Type>ZV|ZD|ZVX|ZDX)-(?<QS>\d\d)(?<CSB>00)")
        NoHP2CSB.Add("^HIT-(?<JointWidth>HP|SP) (?<Type>ZV|ZD|ZVX|ZDX)-(?<QS>\d\d)(?<CSB>(([1-9][0-9])|(0[1-9])))")

        ' This variable refers to the same List object, so the RemoveAt below also removes the
        ' entry from it.
        Dim FirstLayingStrategyLeftY2 As List(Of String) = NoHP2CSB

        ' For slabs wider than half the joint length, only the CSB 00 wish is kept.
        If _Geo.B(m) > Me.getNoCsbLength Then
            NoHP2CSB.RemoveAt(1)
        End If
        ' EleWishHIT1Type
        Dim EleWishHIT1Type As String = "VT, BQZ, BQ"


        ' Lays the left y parts at x = 0 and advances LeftBearingStartIndex past them, so the
        ' right side continues with the following FEM bearings.
        Dim secsLeft = GenerateMultiPieceBearingLeftY(BearingData, LeftBearingStartIndex, NoHP2CSB, EleWishHIT1Type)
        m_LayingSelectionList.AddRange(secsLeft)

        ' If any element laid on the left has a non-zero CSB or matches the BQ pattern, the right
        ' side is limited to CSB 00 and VT, BQZ, sorted by location. Otherwise it gets the other
        ' wish order and no special sort.
        Dim hitSortOrder As ESpecialSortOrder

        ' INFILLS
        If secsLeft.Any(Function(n) n.ElementList.Any(Function(m) If(m.Element Is Nothing, False, (Regex.Match(m.Element.Type, "^HIT-(?<JointWidth>HP|SP) (?<Type>ZV|ZD|ZVX|ZDX)-(?<QS>\d\d)(?<CSB>(([1-9][0-9])|(0[1-9])))").Success OrElse Regex.Match(m.Element.Type, "^HIT-±?A?B?BQ-").Success)))) Then
            NoHP2CSB = New List(Of String)
            NoHP2CSB.Add("^HIT-(?<JointWidth>HP|SP) (?<Type>ZV|ZD|ZVX|ZDX)-(?<QS>\d\d)(?<CSB>00)")

            ' EleWishHIT1Type
            EleWishHIT1Type = "VT, BQZ"
            hitSortOrder = ESpecialSortOrder.Location

        Else
            NoHP2CSB = New List(Of String)
            NoHP2CSB.Add("^HIT-(?<JointWidth>HP|SP) (?<Type>ZV|ZD|ZVX|ZDX)-(?<QS>\d\d)(?<CSB>(([1-9][0-9])|(0[1-9])))")
            NoHP2CSB.Add("^HIT-(?<JointWidth>HP|SP) (?<Type>ZV|ZD|ZVX|ZDX)-(?<QS>\d\d)(?<CSB>00)")

            If _Geo.B(m) > Me.getNoCsbLength Then
                NoHP2CSB.RemoveAt(0)
            End If

            ' EleWishHIT1Type
            EleWishHIT1Type = "VT, BQ"
            hitSortOrder = ESpecialSortOrder.NONE
        End If
        ' The index is passed by value, so the right side takes the bearings after the left ones
        ' without moving the caller's copy.
        Dim secsRight = GenerateMultiPieceBearingRightY(BearingData, LeftBearingStartIndex, NoHP2CSB, EleWishHIT1Type, hitSortOrder)
        m_LayingSelectionList.AddRange(secsRight)

        ' The check and the infills run only when a y side added at least one section.
        If m_LayingSelectionList.Count > iLayingSelectionListStartIndex Then

            ' Finds the main type of the first non-empty element slot among the y-side sections.
            ' If none exists, it stays empty and no relay is triggered.
            Dim firstHitElementMainType As String = String.Empty
            For i = iLayingSelectionListStartIndex To m_LayingSelectionList.Count - 1
                Dim elementList = m_LayingSelectionList(i).ElementList

                For ee As Integer = 0 To elementList.Count - 1
                    If elementList(ee).Element IsNot Nothing Then
                        firstHitElementMainType = elementList(ee).Element.MainType
                        Exit For
                    End If
                Next
                If firstHitElementMainType.Length > 0 Then
                    Exit For
                End If
            Next

            Dim reCalc As Boolean = False

            ' Any y-side element whose main type differs from that first one sets reCalc. Both
            ' loops stop at the first mismatch.
            For i = iLayingSelectionListStartIndex To m_LayingSelectionList.Count - 1
                Dim elementList = m_LayingSelectionList(i).ElementList

                For ee As Integer = 0 To elementList.Count - 1
                    If (elementList.Count > 0) AndAlso elementList(ee).Element IsNot Nothing Then
                        If elementList(ee).Element.MainType <> firstHitElementMainType Then
                            reCalc = True
                            Exit For
                        End If
                    End If
                Next
                If reCalc Then
                    Exit For
                End If
            Next

            If reCalc Then
                ' The relay resets the index, removes every y-side section, and lays both sides
                ' again with the HIT1 types fixed to BQZ, BQ. The left side uses the shared wish
                ' list; the right side keeps the wish list and sort order chosen above.
                LeftBearingStartIndex = leftYStartIndex

                ' remove
                Me.m_LayingSelectionList.RemoveRange(iLayingSelectionListStartIndex, m_LayingSelectionList.Count - iLayingSelectionListStartIndex)
                ' relay
                secsLeft = GenerateMultiPieceBearingLeftY(BearingData, LeftBearingStartIndex, FirstLayingStrategyLeftY2, "BQZ, BQ")  ' ' hack
                m_LayingSelectionList.AddRange(secsLeft)
                secsRight = GenerateMultiPieceBearingRightY(BearingData, LeftBearingStartIndex, NoHP2CSB, "BQZ, BQ", hitSortOrder)
                m_LayingSelectionList.AddRange(secsRight)

            End If


            ' Maybe fill gaps
            ' INFILLS
            Dim infills = Me.GenerateMultiPieceBearingInfills(Me.m_LayingSelectionList)
            ' Infills are computed from the whole list, including x, HT and TA sections, but only
            ' sections whose Direction is "x", "y" or "-y" are used.
            m_LayingSelectionList.AddRange(infills)
        End If
    End Sub

    ''' <summary>
    ''' Builds one x-direction section per supported x part along y = L, between the FEM bearing's
    ''' start and end node X scaled by 1000. Each section is started before it is returned as a
    ''' read-only list.
    ''' </summary>
    Protected Function GenerateMultiPieceBearingX(ByVal BearingData As HIT.Project.HitBearingCase3, ByRef bearingIndex As Integer) As IList(Of HIT.Contract.ILayingSection)
        ' Resetting to −1 makes the first supported part map to Bearing(0). With parts [supported,
        ' unsupported, supported], the parts use Bearing(0) and Bearing(1); unsupported parts use
        ' no FEM bearing.
        bearingIndex = -1
        ' This numeric value of the insulating width setting is not used further in this method.
        Dim NoCsbLength As Double = Pos.GeneralStatements.InsulatingWidth
        Dim ReturnList As New List(Of HIT.Contract.ILayingSection)
        For i As Integer = 0 To BearingData.XBearingParts.Count - 1
            If Not BearingData.XBearingParts(i).Support = HIT.Project.SupportType.Unsupported Then
                bearingIndex += 1
                Dim FemBearing As FemBearing = FemBearingList.GetInstance.Bearing(bearingIndex)
                Dim l As New LayingSection(_serviceContainer, "x", New PointF(FemBearing.StartNode.X * 1000, CSng(_Geo.L(mm))), New PointF(FemBearing.EndNode.X * 1000, CSng(_Geo.L(mm))))
                Dim S1 As HIT.Contract.ILayingSectionStrategy = Nothing
                Dim SSFEM As GeoFEMSynchronization = New GeoFEMSynchronization(New StartEndValue(l.SubLayingSectionList(0).xStart, l.SubLayingSectionList(0).xEnd))
                ' Same length threshold as the one-piece case between the line strategy and the
                ' point support strategy, here without an HT element list or centring offset.
                If FemBearing.l * 1000 > HitSelection.maxLengthOfPointSupport Then
                    S1 = New FemHIT2AbsMaxMVLayingSectionStrategy(_serviceContainer, FemBearing, SSFEM)
                Else
                    S1 = New FemHit2PointSupportStratgy(_serviceContainer, FemBearing, SSFEM)
                End If

                ' Height offset, offset width and concrete cover come from the x part itself, not
                ' from slab-wide values.
                S1.BearingProperties = New BearingProperties(BearingData.XBearingParts(i).HeightOffsetType, BearingData.XBearingParts(i).HeightOffsetWidth(mm), BearingData.XBearingParts(i).ConcreteCover(mm))
                l.SubLayingSectionList(0).LayingStrategyList.Add(S1)
                l.Start()
                ReturnList.Add(l)
                Dim vch As Single = CSng(FemBearing.EndNode.X * 1000)
            End If
        Next
        ' Returned read-only; the caller copies the sections into m_LayingSelectionList with
        ' AddRange.
        Return ReturnList.AsReadOnly
    End Function

    ''' <summary>
    ''' Builds one "y" section per supported y part at x = 0, using FEM node Y values scaled by
    ''' 1000. It continues the shared bearing index by reference and sorts by location.
    ''' </summary>
    Protected Function GenerateMultiPieceBearingLeftY(ByVal BearingData As HIT.Project.HitBearingCase3, ByRef bearingIndex As Integer, ByVal wishElementHIT2Typs As List(Of String), ByVal wishElementHIT1Type As String) As IList(Of HIT.Contract.ILayingSection)
        Dim lfL As Double = _Geo.Lk(mm)
        Dim ReturnList As New List(Of HIT.Contract.ILayingSection)

        ' Each supported y part takes the next FEM bearing after those already used; unsupported
        ' parts are skipped without using an index.
        For i As Integer = 0 To BearingData.YBearingParts.Count - 1
            If BearingData.YBearingParts(i).Support <> HIT.Project.SupportType.Unsupported Then
                bearingIndex += 1
                Dim FemBearing As FemBearing = FemBearingList.GetInstance.Bearing(bearingIndex)

                Dim ls As LayingSection =
                New LayingSection(_serviceContainer, "y", New PointF(0, FemBearing.StartNode.Y * 1000), New PointF(0, FemBearing.EndNode.Y * 1000))
                Dim Strat As HIT.Contract.ILayingSectionStrategy = Nothing
                Dim SFEM As GeoFEMSynchronization = New GeoFEMSynchronization(New StartEndValue(ls.SubLayingSectionList(0).xStart, ls.SubLayingSectionList(0).xEnd))
                ' Long bearings use the moment/shear element-wish strategy; short ones use the
                ' point-support element-wish strategy. Both receive the same wish patterns and
                ' HIT1 types.
                If FemBearing.l * 1000 > HitSelection.maxLengthOfPointSupport Then
                    Strat = New FemHIT2AbsMaxMVLayingSectionElementWishStrategy(_serviceContainer, FemBearing, SFEM, wishElementHIT2Typs, wishElementHIT1Type) With {.SpecialSortOrder = ESpecialSortOrder.Location}
                Else
                    Strat = New FemHit2PointSupportElementWishStratgy(_serviceContainer, FemBearing, SFEM, wishElementHIT2Typs, wishElementHIT1Type) With {.SpecialSortOrder = ESpecialSortOrder.Location}
                End If
                ' Cover and height offset come from the y part.
                Strat.BearingProperties = New BearingProperties(BearingData.YBearingParts(i).HeightOffsetType, BearingData.YBearingParts(i).HeightOffsetWidth(mm), BearingData.YBearingParts(i).ConcreteCover(mm))
                ls.SubLayingSectionList(0).LayingStrategyList.Add(Strat)
                ls.Start()
                ReturnList.Add(ls)
                lfL = CType(FemBearing.EndNode.Y * 1000, Single)
            End If
        Next
        Return ReturnList.AsReadOnly
    End Function

    ''' <summary>
    ''' Mirror of the left-side builder at x = B + insulating width, in the "-y" direction. The sort
    ''' order comes from the caller, and the index parameter is a local copy.
    ''' </summary>
    Protected Function GenerateMultiPieceBearingRightY(ByVal BearingData As HIT.Project.HitBearingCase3, ByVal bearingIndex As Integer, ByVal wishElementHIT2Typs As List(Of String), ByVal wishElementHIT1Type As String, ByVal rightSpecialSortOrder As ESpecialSortOrder) As IList(Of HIT.Contract.ILayingSection)
        Dim lfL As Double = _Geo.Lk(mm)
        ' The enum value of the insulating width serves directly as the column offset from the
        ' slab edge.
        Dim NoCsbLength As Double = Pos.GeneralStatements.InsulatingWidth
        Dim ReturnList As New List(Of HIT.Contract.ILayingSection)

        For i As Integer = 0 To BearingData.YBearingParts.Count - 1
            If Not BearingData.YBearingParts(i).Support = HIT.Project.SupportType.Unsupported Then
                ' Assumes the FEM list holds one bearing per supported right part after the left
                ' ones; the right parts reuse the YBearingParts list of the left side.
                bearingIndex += 1
                Dim FemBearing As FemBearing = FemBearingList.GetInstance.Bearing(bearingIndex)
                Dim ls As LayingSection =
                New LayingSection(_serviceContainer, "-y", New PointF(CSng(_Geo.B(mm) + NoCsbLength), FemBearing.StartNode.Y * 1000), New PointF(CSng(_Geo.B(mm) + NoCsbLength), FemBearing.EndNode.Y * 1000))
                Dim Strat As HIT.Contract.ILayingSectionStrategy = Nothing
                Dim SFEM As GeoFEMSynchronization = New GeoFEMSynchronization(New StartEndValue(ls.SubLayingSectionList(0).xStart, ls.SubLayingSectionList(0).xEnd))
                ' Same threshold rule as on the left side.
                If FemBearing.l * 1000 > HitSelection.maxLengthOfPointSupport Then
                    Strat = New FemHIT2AbsMaxMVLayingSectionElementWishStrategy(_serviceContainer, FemBearing, SFEM, wishElementHIT2Typs, wishElementHIT1Type) With {.SpecialSortOrder = rightSpecialSortOrder}
                Else
                    Strat = New FemHit2PointSupportElementWishStratgy(_serviceContainer, FemBearing, SFEM, wishElementHIT2Typs, wishElementHIT1Type) With {.SpecialSortOrder = rightSpecialSortOrder}
                End If
                Strat.BearingProperties = New BearingProperties(BearingData.YBearingParts(i).HeightOffsetType, BearingData.YBearingParts(i).HeightOffsetWidth(mm), BearingData.YBearingParts(i).ConcreteCover(mm))
                ls.SubLayingSectionList(0).LayingStrategyList.Add(Strat)
                ls.Start()
                ReturnList.Add(ls)
                lfL = CType(FemBearing.EndNode.Y * 1000, Single)
            End If
        Next
        Return ReturnList.AsReadOnly
    End Function

    ''' <summary>
    ''' Fills the gaps along the bottom x edge, the left y edge and the right y edge between laid
    ''' sections and the slab corners. It may first add corner infills, and returns the new sections
    ''' read-only.
    ''' </summary>
    Protected Function GenerateMultiPieceBearingInfills(ByVal layingSections As IList(Of HIT.Contract.ILayingSection)) As IList(Of HIT.Contract.ILayingSection)

        Dim infills As New List(Of HIT.Contract.ILayingSection)

        ' The insulating width setting converted to Single serves as the margin around the slab in
        ' all corner and edge points below.
        Dim NoCsbLength As Single = CType(Pos.GeneralStatements.InsulatingWidth, Single)

        ' Outer extent of the slab including the margin on both sides in x and one side in y.
        Dim outerSize As New SizeF(CSng(_Geo.B(mm) + 2 * NoCsbLength), _Geo.L(mm) + NoCsbLength)
        Dim slabLoggiaRectangle As New RectangleF(New PointF(-NoCsbLength, _Geo.L(mm) + NoCsbLength), outerSize)

        ' Outer corners at the top of both y edges: (−N, L + N) on the left and (B + N, L + N) on
        ' the right, where N is NoCsbLength.
        Dim firstCorner As PointF = New PointF(-NoCsbLength, _Geo.L(mm) + NoCsbLength)
        Dim secondCorner As New PointF(_Geo.B(mm) + NoCsbLength, _Geo.L(mm) + NoCsbLength)

        ' Infills at edges, at the bottom do not arrange them right above the wooden loggia bearing
        Dim firstLaySecList = (From section In layingSections
                               Where String.Equals(section.Direction, "x", StringComparison.InvariantCultureIgnoreCase)).ToList()


        ' Left-side sections are those with Direction "y" and right-side ones those with "-y",
        ' compared case-insensitively.
        Dim secondLaySecList = (From section In layingSections
                                Where String.Equals(section.Direction, "y", StringComparison.InvariantCultureIgnoreCase)).ToList()
        Dim thirdLaySecList = (From section In layingSections
                               Where String.Equals(section.Direction, "-y", StringComparison.InvariantCultureIgnoreCase)).ToList()


        ' With infills between bearings disabled, no infill is produced and an empty list is
        ' returned.
        If Pos.GeneralStatements.ArrangeInfillsBetweenBearings Then

            ' Width of bottom-edge space and height of side space left for a corner at the left
            ' and right corner, used as offsets for the edge infill endpoints.
            Dim bottomSideWithoutOffset As SizeF
            Dim topSideWithoutOffset As SizeF

            ' skip check the entire outer edge has just one sheet
            If Pos.GeneralStatements.UseEdgeInfills Then
                ' With edge infills enabled, both corners reserve N + InfillCornerLength in each
                ' direction.
                bottomSideWithoutOffset = New SizeF(NoCsbLength + Me.InfillCornerLength, NoCsbLength + Me.InfillCornerLength)
                topSideWithoutOffset = bottomSideWithoutOffset
                ' Edge-Infills at bottom. No EdgeInFills are produced at the bottom corners in this phase
                Dim infillBottomWidth = firstLaySecList.First.StartPoint.X + NoCsbLength
                ' First and Max throw when there is no x section or no y/−y section, so this
                ' branch needs at least one of each. The height is the distance from the highest
                ' side section end to L + N.
                Dim infillBottomHeight = outerSize.Height - secondLaySecList.Union(thirdLaySecList).Max(Function(section) section.EndPoint.Y)

                Dim infillBottomSize As New SizeF(infillBottomWidth, infillBottomHeight)
                ' The corner must be at least as large as the corner piece, and never smaller than
                ' INFILL_MIN_LENGTH. For example, with N = 80 and InfillCornerLength = 50,
                ' minWidth is 130. A first x section starting at 200 gives a width of 280, and a
                ' highest side end at L − 60 gives a height of 140, so the corner is laid.
                Dim minWidth As Single = CSng(Math.Max(INFILL_MIN_LENGTH, NoCsbLength + Me.InfillCornerLength))
                If (infillBottomSize.Width >= minWidth AndAlso infillBottomSize.Height >= minWidth) Then
                    Dim lsEdgeInBottom As LayingSection = New LayingSection(_serviceContainer, "ECK", New PointF(CSng(Me.InfillCornerLength), outerSize.Height), New PointF(-NoCsbLength, CSng(_Geo.L(mm) - Me.InfillCornerLength)))
                    Dim sEdgeInBottom As InFillsCornerHIT2Strategy = New InFillsCornerHIT2Strategy(_serviceContainer, NoCsbLength + Me.InfillCornerLength) With {.Angel = Degree.Create(-180)}
                    lsEdgeInBottom.SubLayingSectionList(0).LayingStrategyList.Add(sEdgeInBottom)
                    lsEdgeInBottom.Start()

                    infills.Add(lsEdgeInBottom)

                End If

                'Edge-Infills at right side
                Dim infillRightHeight = infillBottomSize.Height

                ' The right corner width runs from the last x section's end to the outer right
                ' corner. The right corner reuses the height computed for the bottom corner.
                Dim infillRightWidth = secondCorner.X - firstLaySecList.Last().EndPoint.X

                Dim infillRightSize As New SizeF(infillRightWidth, infillRightHeight)
                ' Same size test as the left corner, using the same minWidth.
                If (infillRightSize.Width >= minWidth AndAlso infillRightSize.Height >= minWidth) Then
                    Dim lsEdgeInRight As LayingSection = New LayingSection(_serviceContainer, "ECK", New PointF(CSng(_Geo.B(mm) + NoCsbLength), CSng(_Geo.L(mm) - Me.InfillCornerLength)), New PointF(CSng(_Geo.B(mm) - Me.InfillCornerLength), secondCorner.Y))

                    Dim sEdgeInRight As InFillsCornerHIT2Strategy = New InFillsCornerHIT2Strategy(_serviceContainer, NoCsbLength + Me.InfillCornerLength) With {.Angel = Degree.Create(90)}
                    lsEdgeInRight.SubLayingSectionList(0).LayingStrategyList.Add(sEdgeInRight)
                    lsEdgeInRight.Start()

                    infills.Add(lsEdgeInRight)

                End If
            Else
                ' Testing whether gaps between infills are larger than INFILL_MIN_LENGTH)


                Dim heightOffset As Single = 0.0F
                ' Without edge infills, the width offset defaults to N and the height offset to 0,
                ' so the edge infill reaches the corner.
                Dim widthOffset As Single = NoCsbLength

                ' Item(0) throws if no x section exists.
                Dim firstLaySecListFirst = firstLaySecList.Item(0)
                ' When the highest left section reaches within INFILL_MIN_LENGTH of y = L, the
                ' left infill stops at y = L. If the first x section then starts more than
                ' INFILL_MIN_LENGTH from x = 0, the bottom infill starts right at the outer
                ' corner.
                If (Math.Abs(secondLaySecList.Max(Function(section)
                                                      Return Math.Max(section.StartPoint.Y, section.EndPoint.Y)
                                                  End Function) - (firstCorner.Y - NoCsbLength)) < INFILL_MIN_LENGTH) Then
                    ' skip by have corner-infill
                    heightOffset = NoCsbLength
                    If (Math.Abs(firstLaySecListFirst.StartPoint.X - (firstCorner.X + NoCsbLength)) > INFILL_MIN_LENGTH) Then
                        ' if vertical is infills don't show horizontal filled is to large then skip
                        widthOffset = 0 ' hack
                    End If
                End If
                ' Width feeds the start of the bottom infill; height feeds the end of the left
                ' infill.
                bottomSideWithoutOffset = New SizeF(widthOffset, heightOffset)

                ' Reset before the right corner gets the same treatment.
                heightOffset = 0.0F
                widthOffset = NoCsbLength
                ' Right-corner counterpart: compares the highest "-y" section with y = L and the
                ' last x section's end with x = B.
                If (Math.Abs(thirdLaySecList.Max(Function(section)
                                                     Return Math.Max(section.StartPoint.Y, section.EndPoint.Y)
                                                 End Function) - (secondCorner.Y - NoCsbLength)) < INFILL_MIN_LENGTH) Then
                    ' skip by have corner-infill
                    heightOffset = NoCsbLength
                    Dim firstLaySecListLast = firstLaySecList(firstLaySecList.Count - 1)
                    If (Math.Abs(firstLaySecListLast.EndPoint.X - (secondCorner.X - NoCsbLength)) > INFILL_MIN_LENGTH) Then
                        ' if vertical is infills don't show horizontal filled is to large then skip
                        widthOffset = 0 ' hack
                    End If
                End If
                ' Width feeds the end of the bottom infill; height feeds the end of the right
                ' infill.
                topSideWithoutOffset = New SizeF(widthOffset, heightOffset)
            End If

            ' Infills at bottom
            Dim p1 As PointF = firstCorner + New SizeF(bottomSideWithoutOffset.Width, -NoCsbLength)
            ' Runs one step past the last section so that the gap after the last section up to the
            ' right corner is included. The first gap starts at the left corner shifted by the
            ' bottom offset width, at y = L.
            For counter = 0 To firstLaySecList.Count
                If (counter > 0) Then
                    p1 = firstLaySecList(counter - 1).EndPoint
                End If
                Dim p2 As PointF
                ' Between sections, the gap runs from the previous section's end to the next one's
                ' start. For example, sections 0–1000 and 1200–3000 leave a 200 gap, which gets an
                ' infill.
                If (counter < firstLaySecList.Count) Then
                    p2 = firstLaySecList(counter).StartPoint
                Else
                    p2 = secondCorner - New SizeF(topSideWithoutOffset.Width, NoCsbLength)
                End If
                ' Gaps are taken in list order. Overlapping or reversed neighbours give p1.X ≥
                ' p2.X and are skipped, as are gaps of INFILL_MIN_LENGTH or less.
                If p1.X < p2.X Then
                    Dim ifLS As LayingSection = New LayingSection(_serviceContainer, "x", p1, p2)
                    If ifLS.Length > INFILL_MIN_LENGTH Then
                        Dim ifStrategy As InFillsHIT2Strategy = New InFillsHIT2Strategy(_serviceContainer, ifLS.Length)
                        ifLS.SubLayingSectionList(0).LayingStrategyList.Add(ifStrategy)
                        ifLS.Start()
                        infills.Add(ifLS)
                    End If
                End If
            Next

            ' Infills at left side
            Dim p11 As PointF
            ' This starts the left side infills one below the NoCsb-Infills:
            p11 = firstCorner + New SizeF(NoCsbLength, -CSng(_Geo.L(mm) - _Geo.Lk(mm) + NoCsbLength))
            ' The first gap starts at (0, Lk), since (−N, L + N) + (N, −(L − Lk + N)) = (0, Lk),
            ' and steps through the left sections in list order.
            For counter = 0 To secondLaySecList.Count
                If counter > 0 Then
                    p11 = secondLaySecList(counter - 1).EndPoint
                End If
                Dim p12 As PointF
                If counter < secondLaySecList.Count Then
                    p12 = secondLaySecList(counter).StartPoint
                Else
                    ' The last gap ends at (0, L + N − height offset): L − InfillCornerLength with
                    ' edge infills, L with a near corner, otherwise L + N.
                    p12 = firstCorner + New SizeF(NoCsbLength, -bottomSideWithoutOffset.Height)
                End If
                ' Only upward gaps longer than INFILL_MIN_LENGTH become infill sections.
                If p11.Y < p12.Y Then
                    Dim ifLS As LayingSection = New LayingSection(_serviceContainer, "y", p11, p12)
                    If ifLS.Length > INFILL_MIN_LENGTH Then
                        Dim ifStrategy As InFillsHIT2Strategy = New InFillsHIT2Strategy(_serviceContainer, ifLS.Length)
                        ifLS.SubLayingSectionList(0).LayingStrategyList.Add(ifStrategy)
                        ifLS.Start()
                        infills.Add(ifLS)
                    End If
                End If
            Next

            ' Right here are NO top corner infills, so no special topSideOffset is needed
            Dim p21 = secondCorner + New SizeF(0, -CSng(_Geo.L(mm) - _Geo.Lk(mm) + NoCsbLength))
            ' Infills at right side
            For counter = 0 To thirdLaySecList.Count
                ' The right column starts at (B + N, Lk) and chains end to start through the "-y"
                ' sections, like the left side.
                If (counter > 0) Then
                    p21 = thirdLaySecList(counter - 1).EndPoint
                End If
                Dim p22 As PointF
                If (counter < thirdLaySecList.Count) Then
                    p22 = thirdLaySecList(counter).StartPoint
                Else
                    ' The final gap ends at L + N minus the right corner height offset.
                    p22 = secondCorner + New SizeF(0, -topSideWithoutOffset.Height)
                End If
                ' Same length and direction filter as on the left side.
                If p21.Y < p22.Y Then
                    Dim ifLS As LayingSection = New LayingSection(_serviceContainer, "y", p21, p22)
                    If ifLS.Length > INFILL_MIN_LENGTH Then
                        Dim ifStrategy As InFillsHIT2Strategy = New InFillsHIT2Strategy(_serviceContainer, ifLS.Length)
                        ifLS.SubLayingSectionList(0).LayingStrategyList.Add(ifStrategy)
                        ifLS.Start()
                        infills.Add(ifLS)
                    End If
                End If
            Next


        End If

        ' Returned read-only; the caller adds these sections after all bearing sections.
        Return infills.AsReadOnly
    End Function

    ''' <summary>
    ''' Half of a fixed joint length for the insulating width: 13.5 / 2 = 6.75 for HP and 23 / 2 =
    ''' 11.5 for SP. Any other value returns NaN, so every greater-than comparison against it is
    ''' False.
    ''' </summary>
    Private Function getNoCsbLength() As Double
        Dim NoCSBBearingXLength As Double = Double.NaN
        Select Case Pos.GeneralStatements.InsulatingWidth
            Case EInsulatingWidth.HP
                NoCSBBearingXLength = 13.5
            Case EInsulatingWidth.SP
                NoCSBBearingXLength = 23
        End Select
        Return NoCSBBearingXLength / 2
    End Function

End Class
