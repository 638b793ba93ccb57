' Defines the numeric message IDs of the validation kernel and a set of checks on the current
' position held in locPosition, each producing at most one ValidatingMessage. Every check first
' looks at the geometry case string, the bearing's piece type and whether HT elements or transport
' anchors are switched on. Where geometry checks are needed, it builds a fresh
' HTElementsValidation or TAElementsValidation from m_serviceContainer and locPosition and calls
' Init before the specific check method. It then turns the returned hits into message text. Each
' check ends by passing its message, or Nothing, together with its ID to RefreshMessageList.
' ValidateCuttingVariant hands cutting element variants to SelectionBearingValidation using the
' HIT2 bearing conflict IDs.
Imports SellaVia.Common.Controls
Imports SellaVia.Measurement
Imports HIT.Contract
Imports HIT.Project

Partial Friend Class ValidatingKernel
    Inherits ValidatingKernelBase

    'If field names are changed then validation message types, validation type, 
    'validation types override or implementation should also be changed.
    Friend Enum ID As Integer



        'DatabaseValidation
        DataBaseCheckSum = 10000I


        'HitPositionValidation
        HitPositionCount = 10110I


        'ConcreteValidation
        hHitGeometryhHit = 20110I
        ''' <summary>
        ''' Message IDs are the decimal text of these values, produced by msgId.ToString in the
        ''' checks, so 20120 becomes the ID "20120". Renumbering an entry therefore changes the ID
        ''' string that messages carry, which is why the note above ties names and values to the
        ''' message types.
        ''' </summary>
        hHitGeometryH = 20120I
        hHitGeometryV = 20130I
        HITCounts = 20140I

        SlabGeometrie_B = 20150I
        SlabGeometrie_L = 20160I
        SlabGeometrie_tx = 20170I
        SlabGeometrie_ty = 20180I

        SlabGeometrie_Lk = 20190I
        SlabGeometrie_Lkx = 20200I
        SlabGeometrie_Lky = 20210I
        SlabGeometrie_LSt = 20220I
        SlabGeometrie_nom_c = 20230I

        SpringConstant_Cvz = 20240I
        SpringConstant_Cm = 20250I

        SlabGeometrie_maxLk = 20260I
        ''' <summary>
        ''' The values 20261 and 20262 sit between the ten-step slots of this group, so these
        ''' entries are numbered one apart from the step-of-ten pattern used elsewhere.
        ''' </summary>
        SlabGeometrie_maxLkCase3 = 20261I
        hHitGeometryH_nom_c = 20262I


        'BearingValidation
        Bearing_ManyPartsX = 20300I
        Bearing_ManyPartsY = 20310I
        Bearing_Length = 20320I
        ''' <summary>
        ''' The Obsolete attribute makes the compiler warn wherever Bearing_Length_Case3 is used,
        ''' while its value 20323 stays taken in the enum.
        ''' </summary>
        <Obsolete>
        Bearing_Length_Case3 = 20323I
        Bearing_MinLength = 20330I
        Bearing_Conflict = 20340I
        HIT2_Bearing_Conflict = 20350I
        ''' <summary>
        ''' This entry has the same value, 20350, as HIT2_Bearing_Conflict, so both names produce
        ''' the same message ID string "20350". Converting 20350 back to a name can yield either of
        ''' the two.
        ''' </summary>
        HIT2_Bearing_Conflict_X1 = 20350I
        HIT2_Bearing_Conflict_Y1 = 20351I
        HIT2_Bearing_Conflict_X2 = 20352I
        HIT2_Bearing_Conflict_Y2 = 20353I

        HIT2_Bearing_Length = 20360I
        HIT2_Bearing_MinLength = 20370I

        Bearing_NotchStart = 20380I
        Bearing_NotchEnd = 20390I


        'NoseValidation
        Nose_h = 20410I
        Nose_t = 20420I
        Nose_b = 20430I

        'SystemValidation
        SystemIsUnstable = 20500I
        HasNoLoadsResulting = 20510I

        'LoadValidation


        LoadsMomentAndShearforce_q = 30110I
        LoadsMomentAndShearforce_m = 30120I

        Loads_gSlab = 30130I
        Loads_p = 30140I
        Loads_s0 = 30150I
        Loads_g_Bal = 30160I
        Loads_mR = 30170I
        Loads_gCover = 30180I


        LoadTrain_q = 30210I
        LoadTrain_a = 30220I
        LoadTrain_l = 30230I
        LoadTrain_OutSide = 30231I


        AddLineLoad_x = 30310I
        AddLineLoad_y = 30320I
        AddLineLoad_l = 30330I
        AddLineLoad_g = 30340I
        AddLineLoad_OutSide = 30341I
        AddLineLoad_p = 30342I


        PartialSafetyFactor_g = 40110I
        PartialSafetyFactor_p = 40120I
        PartialSafetyFactor_NL_gg = 40130I
        PartialSafetyFactor_NL_mf = 40140I
        PartialSafetyFactor_PL_gSlab = 40150I
        PartialSafetyFactor_PL_Cover = 40160I
        PartialSafetyFactor_PL_Balustrade = 40170I
        PartialSafetyFactor_PL_pSlab = 40180I
        PartialSafetyFactor_PL_mR = 40190I
        PartialSafetyFactor_PL_ExLineLoads = 40200I
        PartialSafetyFactor_SWE_MueSnow = 40210I
        PartialSafetyFactor_SWE_SaftyClass = 40220I


        LoadsMassVAndVasM_MinMax_M = 50000I
        LoadsMassVAndVasM_MinMax_V = 50001I
        HIT2_Effect_Ratio = 50002I
        HIT2_NotAvailable_HINT = 50003I
        HIT2_NL_KOMO_INFO = 50004I
        HIT2_PL_Greater280_WARNING = 50005I
        HIT2_CASE5_CONTINUOUS_BEARING_LENGTH = 50006I
        HIT2_CASE5_CONCRETE_COVER_5 = 50007I
        HIT_SELECTION_CASE3_Y = 60001I
        HIT_SELECTION_EDGEINFILL = 60002I


        'ExpansionJointValidators


        HIT2_ExpansionJointValidation_X = 60003I
        HIT2_ExpansionJointValidation_Y = 60004I

        USABLE_ELEMENTS_ENDLESS_CASE5_HINT = 70001I

        EN_1992_1_WARNING = 80001I

        'ConcreteBearingGeometryValidation
        HeightOffset_b = 90000I
        HeightOffset_by = 90001I

        HeightOffsetBearingPart_b = 90002I
        HeightOffsetBearingPart_by = 90003I

        HeightOffset_bmax = 90004I
        HeightOffsetY_bmax = 90005I

        HeightOffsetBearingPart_bMax = 90006I
        HeightOffsetBearingPart_byMax = 90007I

        'DowelValidation
        MaximumUtilization = 100000I

        HIT2_ElementOnTheHead = 110000I

        HeightOffset_SK = 120000I
        HeightOffsetSupportTypeFixed = 120001I
        HeightOffsetBearingPartSupportTypeFixed = 120002I
        HeightOffsetYSupportTypeFixed = 120003I
        HeightOffsetYBearingPartSupportTypeFixed = 120004I
        HeightOffset_SK_StraightBar = 120005I
        Minimal_HeightOffset_Hint_OdOu = 120006I
        Minimal_HeightOffset_Hint_Wall = 120007I

        HTElementCutsLayingSection = 120008I
        OuterHTElementsDifferenceExceeded = 120009I
        HTElementCutPoints = 120010I
        TAElementCutsLayingSection = 120011I
        OuterTAElementsDifferenceExceeded = 120012I
        TAElementCutPoints = 120013I
        TAElementCutsHTElement = 120014

    End Enum

    ''' <summary>
    ''' Raises a wall hint when any height offset of the bearing is set to Custom. Cases Case1_1,
    ''' Case1_2, Case2 and Case6 read a HitBearingBase and look only at the X direction. Case3,
    ''' Case4 and Case5 read a HitBearingCase3 and look at X and then Y. Any other geometry case
    ''' leaves msgE as Nothing. The status is the raw Hint, not one mapped through GetStatus as the
    ''' fault checks below do.
    ''' </summary>
    Private Sub Check_Minimal_HeightOffset_Hint_Wall(ByVal i As Integer)
        'message
        Dim msgE As ValidatingMessage = Nothing

        'get id
        Dim msgId As Integer = ID.Minimal_HeightOffset_Hint_Wall

        'get text
        Dim msgText = My.Resources.MinimalHeightOffset_WALL

        Select Case locPosition.Geometry.GeometryCase
            Case "Case1_1", "Case1_2", "Case2", "Case6"
                ' TryCast gives Nothing when the component is not a HitBearingBase, and the check
                ' then ends without a message.
                Dim concreteBearing = TryCast(locPosition.Bearing.GetComponent(Of HitBearingBase), HitBearingBase)
                If concreteBearing IsNot Nothing Then
                    If concreteBearing.Piece = BearingPieceType.OnePiece Then
                        If concreteBearing.HeightOffsetParallelToX.OffsetType = HeightOffsetType.Custom Then msgE = New ValidatingMessage(msgId.ToString, Contract.Status.Hint, msgText)
                    Else
                        ' For a multi-piece bearing a single X part with a Custom offset is
                        ' enough. An empty parts list makes Any return False, so no hint is
                        ' raised.
                        If concreteBearing.XBearingParts.Any(Function(part) part.HeightOffsetType = HeightOffsetType.Custom) Then msgE = New ValidatingMessage(msgId.ToString, Contract.Status.Hint, msgText)
                    End If
                End If
            Case "Case3", "Case4", "Case5"
                Dim Hitbearing = TryCast(locPosition.Bearing.GetComponent(Of HitBearingCase3), HitBearingCase3)
                If Hitbearing IsNot Nothing Then
                    If Hitbearing.Piece = BearingPieceType.OnePiece Then
                        ' The Y offset is only tested when X is not Custom. Both branches build
                        ' the same message, so the order only decides which test fires first.
                        If Hitbearing.HeightOffsetParallelToX.OffsetType = HeightOffsetType.Custom Then
                            msgE = New ValidatingMessage(msgId.ToString, Contract.Status.Hint, msgText)
                        ElseIf Hitbearing.HeightOffsetParallelToY.OffsetType = HeightOffsetType.Custom Then
                            msgE = New ValidatingMessage(msgId.ToString, Contract.Status.Hint, msgText)
                        End If
                    Else
                        ' Y parts are checked only when no X part is Custom, which gives the same
                        ' single hint either way.
                        If Hitbearing.XBearingParts.Any(Function(part) part.HeightOffsetType = HeightOffsetType.Custom) Then
                            msgE = New ValidatingMessage(msgId.ToString, Contract.Status.Hint, msgText)
                        ElseIf Hitbearing.YBearingParts.Any(Function(part) part.HeightOffsetType = HeightOffsetType.Custom) Then
                            msgE = New ValidatingMessage(msgId.ToString, Contract.Status.Hint, msgText)
                        End If
                    End If

                End If
        End Select

        RefreshMessageList(msgE, msgId)

    End Sub

    ''' <summary>
    ''' Reports HT elements that overlap support parts. The check is skipped for Case1_1, Case1_2
    ''' and Case5, and it needs a multi-piece HitBearingBase and the HT elements flag switched on. A
    ''' one-piece or non-HitBearingBase bearing ends with msgE as Nothing.
    ''' </summary>
    Private Sub CheckHTElementCutsLayingSection(i As Integer)
        'message
        Dim msgE As ValidatingMessage = Nothing

        'get id
        Dim msgId As Integer = ID.HTElementCutsLayingSection

        If locPosition.Geometry.GeometryCase <> "Case1_1" And locPosition.Geometry.GeometryCase <> "Case1_2" And locPosition.Geometry.GeometryCase <> "Case5" Then
            Dim bearing = TryCast(locPosition.Bearing.GetComponent(Of HitBearingBase), HitBearingBase)
            If bearing IsNot Nothing AndAlso bearing.Piece = BearingPieceType.Multipiece Then
                If locPosition.SpecialElements.HTElements.HTElements Then
                    'text
                    Dim msgText = My.Resources.OverlappingOfHTElementsWithSupportAreasIsNotPermitted
                    ' A new helper is built on each call, so nothing found here carries over to
                    ' the other checks. Init has to run before CheckHTElementCutsBearing.
                    Dim HTElementsValidation As HTElementsValidation = New HTElementsValidation(m_serviceContainer, locPosition)
                    HTElementsValidation.Init()
                    Dim directionExceeded = HTElementsValidation.CheckHTElementCutsBearing()
                    If directionExceeded.Count > 0 Then
                        Dim cuttings As String = ""
                        For index = 0 To directionExceeded.Count - 1
                            ' Indices in the result are zero-based and shown one-based. For
                            ' example, BearingPart 0, HTPart 2 and direction X give "(<Support> 1,
                            ' HT <Element> 3, <Direction> X) ", with resource texts in the angle
                            ' brackets. Each entry ends with a space, so the entries run on in one
                            ' line.
                            cuttings += String.Format("({0} {1}, HT {2} {3}, {4} {5}) ", My.Resources.Support, directionExceeded(index).BearingPart + 1, My.Resources.Element, directionExceeded(index).HTPart + 1, My.Resources.Direction, directionExceeded(index).Direction)
                        Next
                        ' The status goes through GetStatus rather than being passed directly, and
                        ' the list of overlaps is appended to the resource text after one space.
                        msgE = New ValidatingMessage(msgId.ToString, GetStatus(Contract.Status.Fault), String.Format("{0} {1}", msgText, cuttings))
                    End If
                End If
            End If
        End If
        RefreshMessageList(msgE, msgId)
    End Sub

    ''' <summary>
    ''' Reports HT elements overlapping each other. It needs the same geometry filter and HT flag as
    ''' above but no multi-piece bearing. In the text both numbers are labelled as HT elements: the
    ''' first comes from the BearingPart field of each result and the second from HTPart.
    ''' </summary>
    Private Sub CheckHTElementCutPoints(i As Integer)
        'message
        Dim msgE As ValidatingMessage = Nothing

        'get id
        Dim msgId As Integer = ID.HTElementCutPoints

        If locPosition.Geometry.GeometryCase <> "Case1_1" And locPosition.Geometry.GeometryCase <> "Case1_2" And locPosition.Geometry.GeometryCase <> "Case5" Then
            If locPosition.SpecialElements.HTElements.HTElements Then
                'text
                Dim msgText = My.Resources.OverlappingOfHTElementsIsNotPermitted
                Dim HTElementsValidation As HTElementsValidation = New HTElementsValidation(m_serviceContainer, locPosition)
                HTElementsValidation.Init()
                Dim directionExceeded = HTElementsValidation.CheckHTElementCutPoints()
                If directionExceeded.Count > 0 Then
                    Dim cuttings As String = ""
                    For index = 0 To directionExceeded.Count - 1
                        cuttings += String.Format("(HT {0} {1}, HT {2} {3}, {4} {5}) ", My.Resources.Element, directionExceeded(index).BearingPart + 1, My.Resources.Element, directionExceeded(index).HTPart + 1, My.Resources.Direction, directionExceeded(index).Direction)
                    Next
                    msgE = New ValidatingMessage(msgId.ToString, GetStatus(Contract.Status.Fault), String.Format("{0} {1}", msgText, cuttings))
                End If
            End If
        End If
        RefreshMessageList(msgE, msgId)
    End Sub

    ''' <summary>
    ''' Reports when the distance between the centre lines of the outer HT elements exceeds the
    ''' limit. It applies only to multi-piece HitBearingBase bearings with HT elements switched on,
    ''' outside Case1_1, Case1_2 and Case5.
    ''' </summary>
    Private Sub CheckOuterHTElementsDifferenceExceeded(i As Integer)
        'message
        Dim msgE As ValidatingMessage = Nothing

        'get id
        Dim msgId As Integer = ID.OuterHTElementsDifferenceExceeded

        If locPosition.Geometry.GeometryCase <> "Case1_1" And locPosition.Geometry.GeometryCase <> "Case1_2" And locPosition.Geometry.GeometryCase <> "Case5" Then
            Dim bearing = TryCast(locPosition.Bearing.GetComponent(Of HitBearingBase), HitBearingBase)
            If bearing IsNot Nothing AndAlso bearing.Piece = BearingPieceType.Multipiece Then
                If locPosition.SpecialElements.HTElements.HTElements Then
                    'text
                    Dim msgText = String.Format(My.Resources.TheMaximumDimensionBetweenCentreLinesOfTheOuterHTElementsMustNotExceedTheFollowingLimitHP0MSP1M, 2.3.ToString("N2"), 2.45.ToString("N2"))
                    Dim HTElementsValidation As HTElementsValidation = New HTElementsValidation(m_serviceContainer, locPosition)
                    HTElementsValidation.Init()
                    Dim directionExceeded = HTElementsValidation.CheckOuterHTElementsDifferenceExceeded()
                    ' A message is built only when at least one direction is flagged. With neither
                    ' flagged, msgE stays Nothing.
                    If directionExceeded.XDirectionExceeded Or directionExceeded.YDirectionExceeded Then
                        ' At most one of the three IIf terms is non-empty, so the suffix names the
                        ' flagged directions exactly once. X alone gives "(<Direction> X)", Y
                        ' alone gives "(<Direction> Y)" and both give "(<Direction> X, Y)".
                        Dim direction As String = String.Format("({0} {1}{2}{3})", My.Resources.Direction, IIf(directionExceeded.XDirectionExceeded And Not directionExceeded.YDirectionExceeded, "X", ""), IIf(directionExceeded.YDirectionExceeded And Not directionExceeded.XDirectionExceeded, "Y", ""), IIf(directionExceeded.XDirectionExceeded And directionExceeded.YDirectionExceeded, "X, Y", ""))
                        msgE = New ValidatingMessage(msgId.ToString, GetStatus(Contract.Status.Fault), String.Format("{0} {1}", msgText, direction))

                    End If
                End If
            End If
        End If

        RefreshMessageList(msgE, msgId)
    End Sub

    ''' <summary>
    ''' Reports transport anchors that overlap support parts. It mirrors the HT laying section check
    ''' but depends on the transport anchors flag instead of the HT elements flag.
    ''' </summary>
    Private Sub CheckTAElementCutsLayingSection(i As Integer)
        'message
        Dim msgE As ValidatingMessage = Nothing

        'get id
        Dim msgId As Integer = ID.TAElementCutsLayingSection

        If locPosition.Geometry.GeometryCase <> "Case1_1" And locPosition.Geometry.GeometryCase <> "Case1_2" And locPosition.Geometry.GeometryCase <> "Case5" Then
            Dim bearing = TryCast(locPosition.Bearing.GetComponent(Of HitBearingBase), HitBearingBase)
            If bearing IsNot Nothing AndAlso bearing.Piece = BearingPieceType.Multipiece Then
                If locPosition.SpecialElements.TransportAnchors.TransportAnchors Then
                    'text
                    Dim msgText = My.Resources.OverlappingOfTAElementsWithSupportAreasIsNotPermitted
                    ' Init must precede CheckTAElementCutsBearing, and a fresh helper is made for
                    ' each call.
                    Dim TAElementsValidation As TAElementsValidation = New TAElementsValidation(m_serviceContainer, locPosition)
                    TAElementsValidation.Init()
                    Dim directionExceeded = TAElementsValidation.CheckTAElementCutsBearing()
                    If directionExceeded.Count > 0 Then
                        Dim cuttings As String = ""
                        For index = 0 To directionExceeded.Count - 1
                            ' The anchor index is read from the HTPart field of each result and
                            ' shown one-based after "TA". The support index comes from BearingPart
                            ' plus one.
                            cuttings += String.Format("({0} {1}, TA {2} {3}, {4} {5}) ", My.Resources.Support, directionExceeded(index).BearingPart + 1, My.Resources.Element, directionExceeded(index).HTPart + 1, My.Resources.Direction, directionExceeded(index).Direction)
                        Next
                        msgE = New ValidatingMessage(msgId.ToString, GetStatus(Contract.Status.Fault), String.Format("{0} {1}", msgText, cuttings))
                    End If
                End If
            End If
        End If
        RefreshMessageList(msgE, msgId)

    End Sub


    ''' <summary>
    ''' Reports transport anchors touching HT elements. Both the transport anchors flag and the HT
    ''' elements flag must be on, and the bearing type is not checked. With either flag off, no
    ''' message is built.
    ''' </summary>
    Private Sub CheckTAElementCutsHTElement(i As Integer)
        'message
        Dim msgE As ValidatingMessage = Nothing

        'get id
        Dim msgId As Integer = ID.TAElementCutsHTElement

        If locPosition.Geometry.GeometryCase <> "Case1_1" And locPosition.Geometry.GeometryCase <> "Case1_2" And locPosition.Geometry.GeometryCase <> "Case5" Then
            If locPosition.SpecialElements.TransportAnchors.TransportAnchors AndAlso locPosition.SpecialElements.HTElements.HTElements Then
                'text
                Dim msgText = My.Resources.OverlappingOfHTElementsWithTAElementsIsNotPermitted
                Dim TAElementsValidation As TAElementsValidation = New TAElementsValidation(m_serviceContainer, locPosition)
                TAElementsValidation.Init()
                Dim directionExceeded = TAElementsValidation.CheckTAElementCutsHTElement()  'check if an TAElement is in contact with an HTElement
                If directionExceeded.Count > 0 Then
                    Dim cuttings As String = ""
                    For index = 0 To directionExceeded.Count - 1
                        ' Both indices are zero-based in the result. HTPart 0 and TAPart 1 in
                        ' direction Y give "(HT 1, TA <Element> 2, <Direction> Y) ".
                        cuttings += String.Format("(HT {0}, TA {1} {2}, {3} {4}) ", directionExceeded(index).HTPart + 1, My.Resources.Element, directionExceeded(index).TAPart + 1, My.Resources.Direction, directionExceeded(index).Direction)
                    Next
                    msgE = New ValidatingMessage(msgId.ToString, GetStatus(Contract.Status.Fault), String.Format("{0} {1}", msgText, cuttings))
                End If
            End If
        End If
        RefreshMessageList(msgE, msgId)

    End Sub

    ''' <summary>
    ''' Reports transport anchors overlapping each other. It needs the geometry filter and the
    ''' transport anchors flag but no multi-piece bearing.
    ''' </summary>
    Private Sub CheckTAElementCutPoints(i As Integer)
        'message
        Dim msgE As ValidatingMessage = Nothing

        'get id
        Dim msgId As Integer = ID.TAElementCutPoints

        If locPosition.Geometry.GeometryCase <> "Case1_1" And locPosition.Geometry.GeometryCase <> "Case1_2" And locPosition.Geometry.GeometryCase <> "Case5" Then
            If locPosition.SpecialElements.TransportAnchors.TransportAnchors Then
                'text
                Dim msgText = My.Resources.OverlappingOfTAElementsIsNotPermitted
                Dim TAElementsValidation As TAElementsValidation = New TAElementsValidation(m_serviceContainer, locPosition)
                TAElementsValidation.Init()
                Dim directionExceeded = TAElementsValidation.CheckTAElementCutPoints()
                If directionExceeded.Count > 0 Then
                    Dim cuttings As String = ""
                    For index = 0 To directionExceeded.Count - 1
                        ' Both numbers are shown as TA elements. The first comes from BearingPart
                        ' and the second from HTPart of each result, both shown one-based.
                        cuttings += String.Format("(TA {0} {1}, TA {2} {3}, {4} {5}) ", My.Resources.Element, directionExceeded(index).BearingPart + 1, My.Resources.Element, directionExceeded(index).HTPart + 1, My.Resources.Direction, directionExceeded(index).Direction)
                    Next
                    msgE = New ValidatingMessage(msgId.ToString, GetStatus(Contract.Status.Fault), String.Format("{0} {1}", msgText, cuttings))
                End If
            End If
        End If
        RefreshMessageList(msgE, msgId)

    End Sub

    ''' <summary>
    ''' Reports when the distance between the centre lines of the outer transport anchors exceeds
    ''' the limit. It uses the same filters as the HT version, except that it depends on the
    ''' transport anchors flag.
    ''' </summary>
    Private Sub CheckOuterTAElementsDifferenceExceeded(i As Integer)
        'message
        Dim msgE As ValidatingMessage = Nothing

        'get id
        Dim msgId As Integer = ID.OuterTAElementsDifferenceExceeded

        If locPosition.Geometry.GeometryCase <> "Case1_1" And locPosition.Geometry.GeometryCase <> "Case1_2" And locPosition.Geometry.GeometryCase <> "Case5" Then
            Dim bearing = TryCast(locPosition.Bearing.GetComponent(Of HitBearingBase), HitBearingBase)
            If bearing IsNot Nothing AndAlso bearing.Piece = BearingPieceType.Multipiece Then
                If locPosition.SpecialElements.TransportAnchors.TransportAnchors Then
                    'text
                    Dim msgText = String.Format(My.Resources.TheMaximumDimensionBetweenCentreLinesOfTheOuterTAElementsMustNotExceedTheFollowingLimitHP0MSP1M, 2.3.ToString("N2"), 2.45.ToString("N2"))
                    Dim TAElementsValidation As TAElementsValidation = New TAElementsValidation(m_serviceContainer, locPosition)
                    TAElementsValidation.Init()
                    Dim directionExceeded = TAElementsValidation.CheckOuterTAElementsDifferenceExceeded()
                    If directionExceeded.XDirectionExceeded Or directionExceeded.YDirectionExceeded Then
                        ' This builds the same suffix as the HT version. For example, only Y
                        ' flagged gives "(<Direction> Y)".
                        Dim direction As String = String.Format("({0} {1}{2}{3})", My.Resources.Direction, IIf(directionExceeded.XDirectionExceeded And Not directionExceeded.YDirectionExceeded, "X", ""), IIf(directionExceeded.YDirectionExceeded And Not directionExceeded.XDirectionExceeded, "Y", ""), IIf(directionExceeded.XDirectionExceeded And directionExceeded.YDirectionExceeded, "X, Y", ""))
                        msgE = New ValidatingMessage(msgId.ToString, GetStatus(Contract.Status.Fault), String.Format("{0} {1}", msgText, direction))
                    End If
                End If
            End If
        End If
        RefreshMessageList(msgE, msgId)

    End Sub

    ''' <summary>
    ''' The four conflict IDs are assigned before CheckCuttingElements runs, so the validator can
    ''' tag its findings with them. The Boolean it returns is passed straight back to the caller.
    ''' </summary>
    Public Overrides Function ValidateCuttingVariant(ByVal cuttingElementVariant As IList(Of ICuttingElement)) As Boolean
        Dim bearingValidator As New SelectionBearingValidation(m_serviceContainer, locPosition)
        bearingValidator.IdErrorX2 = ID.HIT2_Bearing_Conflict_X2
        bearingValidator.IdErrorY2 = ID.HIT2_Bearing_Conflict_Y2
        bearingValidator.IdErrorX1 = ID.HIT2_Bearing_Conflict_X1
        bearingValidator.IdErrorY1 = ID.HIT2_Bearing_Conflict_Y1
        Return bearingValidator.CheckCuttingElements(cuttingElementVariant)
    End Function

End Class
