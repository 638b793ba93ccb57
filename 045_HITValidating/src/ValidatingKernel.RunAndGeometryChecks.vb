' Runs a fixed sequence of plausibility checks on the current position and records the findings as
' validation messages. ValidatingAll clears any existing messages, fills IDList with check IDs in
' a set order, and calls Validating. Validating walks IDList in that order and uses Select Case to
' send each ID to its check method. Each check reads geometry, bearing or load components from
' locPosition and passes values with the ID to ValidatingRange. Some checks also build an extra
' ValidatingMessage under their own fixed ID and hand it, or Nothing, to RefreshMessageList. Init
' resets the base state and then PointWithinSlab.
Option Explicit On
Option Strict On
Imports SellaVia.Measurement
Imports SellaVia.Services
Imports HIT.Contract
Imports HIT.Project
Imports HIT.Project.Contracts

Partial Friend Class ValidatingKernel
  Inherits ValidatingKernelBase

#Region "Fields"
#End Region

#Region "Ctor"

#End Region

#Region "Interface"

#End Region

#Region "Private Methods"
#Region "checkAllCombined"
#End Region
#Region "checkValidationBasic"

''' <summary>
''' Starts a full validation run: clears stale messages, queues every check ID in run order, and
''' then dispatches them. IDList is only appended to here and is never cleared, so its contents
''' before the call remain at the front of the list.
''' </summary>
Private Sub ValidatingAll()
  ' The "Clear" notification is raised only when there was something to remove. An already empty
  ' message list does not fire OnMessageListChanged.
  If _MessageList.Count > 0 Then
    _MessageList.Clear()
    OnMessageListChanged(Nothing, "Clear")
  End If

  'rausnehmen
  IDList.Add(10110)

  'Hit
  IDList.Add(20110)
  IDList.Add(20120)
  IDList.Add(20130)
  IDList.Add(20140)

  'CaseSlabGeometry
  IDList.Add(20150)
  IDList.Add(20160)
  IDList.Add(20170)
  IDList.Add(20180)
  IDList.Add(20190)
  IDList.Add(20200)
  IDList.Add(20210)
  IDList.Add(20220)
  IDList.Add(20230)
  IDList.Add(20240)
  IDList.Add(20250)
  IDList.Add(20260)
  ' 20262 is queued last in the slab geometry group, so the cover and height combination check
  ' runs after the single-value slab range checks.
  IDList.Add(20262)

  'hHitNose
  IDList.Add(20410)
  IDList.Add(20420)
  IDList.Add(20430)

  'hHITBearing
  IDList.Add(20300)
  IDList.Add(20310)
  IDList.Add(20320)
  IDList.Add(20330)
  IDList.Add(20340)
  IDList.Add(20380)
  IDList.Add(20390)

  ' These HIT2 bearing IDs are queued after 20380 and 20390. The position of an ID in IDList, not
  ' its numeric value, decides when its check runs.
  IDList.Add(20350)
  IDList.Add(20360)
  IDList.Add(20370)

  'Load
  IDList.Add(30110)
  IDList.Add(30120)
  IDList.Add(30130)
  IDList.Add(30140)
  IDList.Add(30150)
  IDList.Add(30160)
  IDList.Add(30170)
  IDList.Add(30180)

  'LoadTrain
  IDList.Add(30210)
  IDList.Add(30220)
  IDList.Add(30230)
  IDList.Add(30231)

  'AddLineLoad
  IDList.Add(30310)
  IDList.Add(30320)
  IDList.Add(30330)
  IDList.Add(30340)
  IDList.Add(30342)
  IDList.Add(30341)

  'GeneralStatements PartialSafetyFactor
  IDList.Add(40110)
  IDList.Add(40120)
  IDList.Add(40130)
  IDList.Add(40140)
  IDList.Add(40150)
  IDList.Add(40160)
  IDList.Add(40170)
  IDList.Add(40180)
  IDList.Add(40190)
  IDList.Add(40200)
  IDList.Add(40210)
  IDList.Add(40220)

  'Results
  IDList.Add(20500)
  IDList.Add(20510)

  IDList.Add(50000)
  IDList.Add(50001)
  IDList.Add(50002)
  IDList.Add(50003)
  IDList.Add(50004)

  IDList.Add(60001)
  IDList.Add(60002)


  IDList.Add(50006)
  IDList.Add(50007)

  IDList.Add(80001)

  IDList.Add(70001)

  'CaseSlabGeometrie Line 65- 60
  IDList.Add(90000)
  IDList.Add(90001)
  IDList.Add(90002)
  IDList.Add(90003)
  IDList.Add(90006)
  IDList.Add(90007)
  ' 120000 is queued inside the offset group, between 90007 and 90004. Its check therefore runs
  ' among the offset width checks rather than with the other 120000-range IDs.
  IDList.Add(120000)
  IDList.Add(90004)
  IDList.Add(90005)

  IDList.Add(120001)
  IDList.Add(120002)


  IDList.Add(120003)
  IDList.Add(120004)

  'Boden und Deckenexpansionsfuge
  IDList.Add(120006)
  IDList.Add(120007)

  'CheckPrecastElement
  IDList.Add(100000)

  IDList.Add(110000)
  IDList.Add(120008)
  IDList.Add(120010)
  IDList.Add(120009)

  IDList.Add(120011)
  IDList.Add(120013)
  IDList.Add(120012)

  IDList.Add(120014)

  ' Dispatch happens only after every ID has been added, so each check sees the complete list when
  ' it reads its own ID through IDList(i).
  Validating()

End Sub

''' <summary>
'''Validating schleife
''' </summary>
''' <remarks></remarks>
Private Sub Validating()
  ' Upper loop bound. An empty IDList gives -1 here, and the For loop then runs zero times.
  Dim numberList As Integer = IDList.Count - 1

  For i As Integer = 0 To numberList
    ' Each value in IDList is matched against the cases below. An ID with no matching Case does
    ' nothing. Checks receive the index i rather than the ID, and read the ID back as IDList(i) to
    ' tag their range messages.
    Select Case IDList(i)
#Region "20000"
      Case 10000
        Check_DataBaseCheckSum_Warning(i)
      Case 10110
        Check_HitPositionCount(i)
      Case 20110
        Check_hHitGeometryhHit(i)
      Case 20120
        Check_hHitGeometryh(i)
      Case 20262
        ' This check takes no index and uses its own fixed message ID 20262 instead of reading
        ' IDList.
        Check_hHitGeometryh_nom_c()
      Case 20130
        Check_hHitGeometryV(i)
      Case 20140
        Check_HITCounts(i)
      Case 20150
        Check_SlabGeometrie_B(i)
      Case 20160
        Check_SlabGeometrie_L(i)
      Case 20170
        Check_SlabGeometrie_tx(i)
      Case 20180
        Check_SlabGeometrie_ty(i)
      Case 20190
        Check_SlabGeometrie_Lk(i)
      Case 20200
        Check_SlabGeometrie_Lkx(i)
      Case 20210
        Check_SlabGeometrie_Lky(i)
      Case 20220
        Check_SlabGeometrie_LSt(i)
      Case 20230
        Check_SlabGeometrie_nom_c(i)
      Case 20240
        Check_SpringConstant_Cvz(i)
      Case 20250
        Check_SpringConstant_Cm(i)
      Case 20260
        Check_maxLk(i)
      Case 20410
        Check_SlabGeometrie_Nose_h(i)
      Case 20420
        Check_SlabGeometrie_Nose_t(i)
      Case 20430
        Check_SlabGeometrie_Nose_b(i)
      Case 20300
        Check_Bearing_ManyPartsX(i)
      Case 20310
        Check_Bearing_ManyPartsY(i)
      Case 20320
        Check_BearingLength(i)
      Case 20330
        Check_Bearing_MinLength(i)
      Case 20340
        Check_Bearing_Conflict(i)
      Case 20380
        Check_Bearing_NotchStart(i)
      Case 20390 ' Bearing Notch(Kerbe) hat keine Unterlager, Dies wird geloescht, da außerhalb der Auflagerbreite
        Check_Bearing_NotchEnd(i)
#End Region
#Region "20350"
      Case 20350
        Check_HIT2_Bearing_Conflict(i)
      Case 20360
        Check_HIT2_Bearing_Length(i)
      Case 20370
        Check_HIT2_Bearing_MinLength(i)
      Case 50006
        Check_HIT2_CASE5_CONTINUOUS_BEARING_LENGTH(i)
#End Region
#Region "30000"
      Case 30110
        Check_LoadsMomentAndShearforce_q(i)
      Case 30120
        Check_LoadsMomentAndShearforce_m(i)
      Case 30130
        Check_Loads_gSlab(i)
      Case 30140
        Check_Loads_p(i)
      Case 30150
        Check_Loads_s0(i)
      Case 30160
        Check_Loads_g_Bal(i)
      Case 30170
        Check_Loads_mR(i)
      Case 30180
        Check_Loads_gCover(i)


      Case 30210
        Check_LoadTrain_q(i)
      Case 30220
        Check_LoadTrain_a(i)
      Case 30230
        Check_LoadTrain_l(i)
      Case 30231
        Check_LoadTrain_OutSide(i)


      Case 30310
        Check_AddLineLoad_x(i)
      Case 30320
        Check_AddLineLoad_y(i)
      Case 30330
        Check_AddLineLoad_l(i)
      Case 30340
        Check_AddLineLoad_q(i)
      Case 30342
        Check_AddLineLoad_p(i)
      Case 30341
        Check_AddLineLoad_OutSide(i)

#End Region
#Region "40000"
      Case 40110
        Check_PartialSafetyFactor_g(i)
      Case 40120
        Check_PartialSafetyFactor_p(i)
      Case 40130
        Check_PartialSafetyFactor_gg(i)
      Case 40140
        Check_PartialSafetyFactor_mf(i)
      Case 40150
        Check_PartialSafetyFactor_PL_gSlab(i)
      Case 40160
        Check_PartialSafetyFactor_PL_Cover(i)
      Case 40170
        Check_PartialSafetyFactor_PL_Balustrade(i)
      Case 40180
        Check_PartialSafetyFactor_PL_pSlab(i)
      Case 40190
        Check_PartialSafetyFactor_PL_mR(i)
      Case 40200
        Check_PartialSafetyFactor_PL_ExLineLoads(i)
      Case 40210
        Check_PartialSafetyFactor_SWE_MueSnow(i)
      Case 40220
        Check_PartialSafetyFactor_SWE_SaftyClass(i)
#End Region
#Region "50000"

      Case 20500
        Check_SystemIsUnstable(i)
      Case 20510
        Check_HasNoLoadsResulting(i)

      Case 50000
        Check_HIT2_LoadsMassVAndVasM_MinMax_M(i)
      Case 50001
        Check_HIT2_LoadsMassVAndVasM_MinMax_V(i)
      Case 50002
        Check_HIT2_Effect_Ratio(i)
      Case 50004
        Check_HIT2_NL_KOMO_INFO(i)

      Case 60001
        Check_HIT_SELECTION_CASE3_Y(i)
      Case 60002
        Check_HIT_SELECTION_EDGEINFILL(i)
      Case 50007
        Check_HIT2_CASE5_CONCRETE_COVER_5(i)

      Case 70001
        CHECK_ENDLESS_AND_CASE5_HINT(i)

      Case 80001
        Check_EN_1992_1_WARNING(i)
#End Region
#Region "Offset"
      Case 90000 '67
        Check_HeightOffsetMinWidth(i)
      Case 90004 '71
        Check_HeightOffsetMaxWidth(i)
      Case 90005 '72
        Check_HeightOffsetYMaxWidth(i)
      Case 90001 '68
        Check_HeightOffsetYMinWidth(i)
      Case 90002 '69
        Check_HeightOffsetBearingPartMinWidth(i)
      Case 90003 '70
        Check_HeightOffsetYBearingPartMinWidth(i)
      Case 90006 '73
        Check_HeightOffsetBearingPartMaxWidth(i)
      Case 90007 '74
        Check_HeightOffsetYBearingPartMaxWidth(i)
#End Region
#Region "100000"

      Case 100000
        Check_MaximumUtilization(i)

#End Region
#Region "110000"
      Case 110000
        Check_HIT2_ElementOnTheHead(i)
      Case 120000 '85
        Check_HeightOffset_SK(i)
#End Region
#Region "120000"
      Case 120001
        Check_HeightOffsetSupportTypeFixed(i)
      Case 120002
        Check_HeightOffsetBearingPartSupportTypeFixed(i)
      Case 120003
        Check_HeightOffsetYSupportTypeFixed(i)
      Case 120004
        Check_HeightOffsetYBearingPartSupportTypeFixed(i)
#End Region
#Region "60000"
      Case 60003
        Check_ExpansionJointValidation_X(i)
      Case 60004
        Check_ExpansionJointValidation_Y(i)

#End Region
#Region "Boden und Deckenexpansionsfuge"
      Case 120006
        Check_Minimal_HeightOffset_Hint_OdOu(i)
      Case 120007
        Check_Minimal_HeightOffset_Hint_Wall(i)
#End Region
#Region "Height Offset Validations"
      Case 120008
        CheckHTElementCutsLayingSection(i)
      Case 120010
        CheckHTElementCutPoints(i)
      Case 120009
        CheckOuterHTElementsDifferenceExceeded(i)
      Case 120011
        CheckTAElementCutsLayingSection(i)
      Case 120013
        CheckTAElementCutPoints(i)
      Case 120012
        CheckOuterTAElementsDifferenceExceeded(i)
      Case 120014
        CheckTAElementCutsHTElement(i)
#End Region
    End Select
  Next
End Sub
#Region "CheckHITPosition"
''' <summary>
'''Check HIT-Position
''' </summary>
''' <param name="i"></param>
''' <remarks></remarks>
Private Sub Check_HitPositionCount(ByVal i As Integer)
  ' Validates the number of positions against the range registered for this check ID. No unit
  ' argument is passed because the value is a count.
  ValidatingRange(Of Integer)(locPosition.Count, IDList(i), NameOf(locPosition.Count), My.Resources.CountOfPositions)
End Sub
#End Region
#Region "CheckhHitGeometry"
''' <summary>
''' ID:201-1 hHit-Value
''' </summary>
''' <param name="i"></param>
''' <remarks></remarks>
Private Sub Check_hHitGeometryhHit(ByVal i As Integer)
  ' The hHIT checks all fetch the hHitGeometry component first. When the position has none, the
  ' check is skipped entirely and no message is refreshed.
  Dim hc As hHitGeometry = locPosition.Geometry.GetComponentObject(Of hHitGeometry)()
  If hc IsNot Nothing Then
    ' CInt rounds to the nearest integer and sends halves to the even neighbour, so an hHIT of
    ' 220.5 mm is range-checked as 220.
    ValidatingRange(Of Integer)(CInt(hc.hHIT(Linear.mm)), CurrentMainLinearUnit, IDList(i), NameOf(hc.hHIT), My.Resources.ValueOfElementThickness)

    Dim messageID As Integer
    Dim newMessage As IValidatingMessage
    ' The additional design-code rule uses its own ID, 20111, separate from the range check ID, so
    ' the two messages are tracked independently.
    messageID = 20111
    newMessage = Nothing
    Dim maxElementThicknessForHit2 As Double = 280
    ' The rule applies only when the design code equals "PL HIT2" exactly. For example, hHIT = 300
    ' mm exceeds the 280 mm limit and gives an Error, while 280 mm passes because the comparison
    ' is strict.
    If locPosition.GeneralStatements.DesignCode.Equals("PL HIT2") AndAlso hc.hHIT(Linear.mm) > maxElementThicknessForHit2 Then
      newMessage = New ValidatingMessage(messageID.ToString(), GetStatus(HIT.Contract.Status.Error), String.Format(My.Resources.ElementHeightGreater0NotPermissionConform, maxElementThicknessForHit2))
      newMessage.Token = New ValidatingMessageToken(propertyName)
    End If

    ' Called whether or not a message was built. When the rule holds, RefreshMessageList receives
    ' Nothing together with ID 20111.
    RefreshMessageList(newMessage, messageID)
  End If

End Sub

''' <summary>
''' ID:201-2 h-Value
''' </summary>
''' <param name="i"></param>
''' <remarks></remarks>
Private Sub Check_hHitGeometryh(ByVal i As Integer)
  Dim hc As hHitGeometry = locPosition.Geometry.GetComponentObject(Of hHitGeometry)()
  If hc IsNot Nothing Then
    ' The slab thickness h is range-checked in millimetres before it is compared with the element
    ' thickness.
    ValidatingRange(Of Double)(hc.h(Linear.mm), CurrentMainLinearUnit, IDList(i), NameOf(hc.h), My.Resources.ValueOfSlabThickness)
    Dim messageID As Integer
    Dim newMessage As IValidatingMessage
    messageID = 20121
    newMessage = Nothing
    ' The 0.0001 mm tolerance keeps equal values from warning. For example, h = 220 and hHIT = 220
    ' passes, while h = 200 and hHIT = 220 is below 219.9999 and warns.
    If hc.h(Linear.mm) < hc.hHIT(Linear.mm) - 0.0001 Then
      newMessage = New ValidatingMessage(messageID.ToString(), GetStatus(HIT.Contract.Status.Warning), String.Format(My.Resources.SlabThicknessGreaterElementThickness))
      newMessage.Token = New ValidatingMessageToken(propertyName)
    End If

    RefreshMessageList(newMessage, messageID)
  End If
End Sub


''' <summary>
''' ID:201-?? h-Value  checked for Case1_2
''' </summary>
''' <remarks></remarks>
Private Sub Check_hHitGeometryh_nom_c()
  ' Combines slab thickness, nominal cover and the number of bearing supports or loads for the
  ' current geometry case into one warning under ID 20262.
  Dim hc As hHitGeometry = locPosition.Geometry.GetComponentObject(Of hHitGeometry)()
  If hc IsNot Nothing Then
    Dim slabG As CaseSlabGeomerie = locPosition.Geometry.GetComponentObject(Of CaseSlabGeomerie)()
    ' Missing slab geometry, or a missing case-specific geometry below, returns before
    ' RefreshMessageList, so the message for 20262 is left as it was.
    If slabG Is Nothing Then Return
    Dim bearingNumber As Integer = 0
    ' Loads
    Dim isloads As Boolean = False

    ' Each case counts the bearing supports that take part in the rule. A GeometryCase not listed
    ' here leaves bearingNumber at 0 and isloads False.
    Select Case locPosition.Geometry.GeometryCase
      Case "Case1_1"
        Dim g As Case1Dot1SlabGeometrie = TryCast(locPosition.Geometry.GetComponent(Of Case1Dot1SlabGeometrie)(), Case1Dot1SlabGeometrie)
        If g Is Nothing Then Return
        Dim val As LoadsMassVAndVasM = TryCast(locPosition.Loads.GetComponent(Of LoadsMassVAndVasM)(), LoadsMassVAndVasM)
        If val IsNot Nothing Then
          ' Any non-zero maximum or minimum line moment marks the position as loaded. For example,
          ' maxM = 0 and minM = -5 kNmm/mm sets isloads to True.
          If (Math.Abs(val.maxM(LineMoment.kNmm_mm)) > 0 _
              Or Math.Abs(val.minM(LineMoment.kNmm_mm)) > 0) Then
            isloads = True
          End If
        End If

      Case "Case1_2"
        Dim g As Case1Dot2SlabGeometrie = TryCast(locPosition.Geometry.GetComponent(Of Case1Dot2SlabGeometrie)(), Case1Dot2SlabGeometrie)
        If g Is Nothing Then Return
        Dim val As LoadsMassVAndVasM = TryCast(locPosition.Loads.GetComponent(Of LoadsMassVAndVasM)(), LoadsMassVAndVasM)
        If val IsNot Nothing Then
          If (Math.Abs(val.maxM(LineMoment.kNmm_mm)) > 0 _
              Or Math.Abs(val.minM(LineMoment.kNmm_mm)) > 0) Then

            isloads = True
          End If
        End If
      Case "Case2"
        Dim g As Case2SlabGeometrie = TryCast(locPosition.Geometry.GetComponent(Of Case2SlabGeometrie)(), Case2SlabGeometrie)
        If g Is Nothing Then Return
        ' A Case2 geometry always counts as one bearing.
        bearingNumber += 1

      Case "Case3"
        Dim g As Case3SlabGeometrie = TryCast(locPosition.Geometry.GetComponent(Of Case3SlabGeometrie)(), Case3SlabGeometrie)
        If g Is Nothing Then Return
        Dim b As HitBearingCase3 = TryCast(locPosition.Bearing.GetComponent(Of HitBearingCase3)(), HitBearingCase3)
        If b IsNot Nothing Then
          ' A multipiece bearing counts every X and Y part. For example, two X parts and one Y
          ' part give bearingNumber = 3.
          If b.Piece = BearingPieceType.Multipiece Then
            bearingNumber += b.XBearingParts.Count
            bearingNumber += b.YBearingParts.Count
          End If
        End If

        If b IsNot Nothing Then  'two Points at same Position
          ' A one-piece bearing counts as a single support.
          If b.Piece = BearingPieceType.OnePiece Then bearingNumber += 1
        End If

      Case "Case4"
        Dim g As Case4SlabGeometrie = TryCast(locPosition.Geometry.GetComponent(Of Case4SlabGeometrie)(), Case4SlabGeometrie)
        If g Is Nothing Then Return

        Dim b As HitBearingCase4 = TryCast(locPosition.Bearing.GetComponent(Of HitBearingCase4)(), HitBearingCase4)
        If b IsNot Nothing Then
          If b.Piece = BearingPieceType.Multipiece Then
            bearingNumber += b.XBearingParts.Count
            bearingNumber += b.YBearingParts.Count
          End If
        End If

        If b IsNot Nothing Then  'two Points at same Position
          If b.Piece = BearingPieceType.OnePiece Then bearingNumber += 1
        End If

        If b IsNot Nothing Then
          ' In Case4 a corner point support adds one more to the count.
          If (b.CornerPointSupport) Then bearingNumber += 1
        End If


      Case "Case5"
        Dim g As Case5SlabGeometrie = TryCast(locPosition.Geometry.GetComponent(Of Case5SlabGeometrie)(), Case5SlabGeometrie)
        If g Is Nothing Then Return

        Dim b As HitBearingCase5 = TryCast(locPosition.Bearing.GetComponent(Of HitBearingCase5)(), HitBearingCase5)
        If b IsNot Nothing Then
          If b.Piece = BearingPieceType.Multipiece Then
            bearingNumber += b.XBearingParts.Count
            bearingNumber += b.YBearingParts.Count
          End If
        End If

        If b IsNot Nothing Then  'two Points at same Position
          If b.Piece = BearingPieceType.OnePiece Then bearingNumber += 1
        End If

        If b IsNot Nothing Then
          ' In Case5 each active point support adds one. A one-piece bearing with corner and left
          ' supports therefore gives 3.
          If (b.CornerPointSupport) Then bearingNumber += 1
          If (b.LeftPointSupport) Then bearingNumber += 1
          If (b.RightPointSupport) Then bearingNumber += 1
        End If


      Case "Case6"
        Dim g As Case6SlabGeometrie = TryCast(locPosition.Geometry.GetComponent(Of Case6SlabGeometrie)(), Case6SlabGeometrie)
        If g Is Nothing Then Return

        Dim b As HitBearingCase6 = TryCast(locPosition.Bearing.GetComponent(Of HitBearingCase6)(), HitBearingCase6)
        If b IsNot Nothing Then
          If b.Piece = BearingPieceType.Multipiece Then
            ' Case6 counts only the X parts of a multipiece bearing. An active point support adds
            ' one more below.
            bearingNumber += b.XBearingParts.Count
          End If
        End If

        If b IsNot Nothing Then  'two Points at same Position
          If b.Piece = BearingPieceType.OnePiece Then bearingNumber += 1
        End If

        If b IsNot Nothing Then
          If (b.PointSupport) Then bearingNumber += 1
        End If

    End Select
    Dim messageID As Integer
    Dim newMessage As IValidatingMessage
    messageID = 20262
    newMessage = Nothing

    Dim minSlabH As Double = 180

    ' And and Or do not short-circuit, so every operand is evaluated. If isloads is True, the
    ' warning is raised whatever h and the cover are. Otherwise h must be below 180 mm, nomC or
    ' nomCy must equal 50 mm, and at least one bearing must be counted. For example, Case3
    ' one-piece with h = 160 and nomC = 50 warns, and h = 200 does not.
    If ((hc.h(Linear.mm) < minSlabH) And (slabG.nomC(Linear.mm) = 50 Or slabG.nomCy(Linear.mm) = 50) And bearingNumber > 0) Or
        isloads Then ' only as info.
      newMessage = New ValidatingMessage(messageID.ToString(), GetStatus(HIT.Contract.Status.Warning), String.Format(My.Resources.MinimumSlabHeightOf18RequiredForCNom5))
      newMessage.Token = New ValidatingMessageToken(propertyName)
    End If

    ' In Case5 the same warning is raised for any h below 180 mm, independent of cover and bearing
    ' count.
    If (locPosition.Geometry.GeometryCase.Equals("Case5")) Then
      If ((hc.h(Linear.mm) < minSlabH)) Then 'if cnom is Higher than 5 cm the hight must be higher than 180 mm
        newMessage = New ValidatingMessage(messageID.ToString(), GetStatus(HIT.Contract.Status.Warning), String.Format(My.Resources.MinimumSlabHeightOf18RequiredForCNom5))
        newMessage.Token = New ValidatingMessageToken(propertyName)
      End If
    End If

    ' Called with Nothing when neither condition holds, so ID 20262 is refreshed on every pass
    ' that gets this far.
    RefreshMessageList(newMessage, messageID)

  End If
End Sub

''' <summary>
''' ID:2012-?? h-Value  Check FireCase
''' </summary>
''' <remarks></remarks>
Private Sub Check_hHitGeometryV(ByVal i As Integer)
  Dim hc As hHitGeometry = locPosition.Geometry.GetComponentObject(Of hHitGeometry)()
  If hc IsNot Nothing Then
    ' The height difference v is range-checked before its upper bound is derived from the two
    ' thicknesses.
    ValidatingRange(Of Double)(hc.v(Linear.mm), CurrentMainLinearUnit, IDList(i), NameOf(hc.v), My.Resources.ValueOfHightDifference)
    Dim messageID As Integer

    Dim newMessage As IValidatingMessage
    messageID = 20131
    newMessage = Nothing

    ' v may not exceed h - hHIT, with 0.0001 mm tolerance. For example, h = 250 and hHIT = 220
    ' allow up to 30.0001, so v = 30 passes and v = 31 warns.
    If hc.v(Linear.mm) > hc.h(Linear.mm) - hc.hHIT(Linear.mm) + 0.0001 Then
      newMessage = New ValidatingMessage(messageID.ToString(), GetStatus(HIT.Contract.Status.Warning), String.Format(My.Resources.HightDifferenceLittlerOrEqualTheDifferenceOfSlabThicknessAndElementThickness))
      newMessage.Token = New ValidatingMessageToken(propertyName)
    End If

    RefreshMessageList(newMessage, messageID)

  End If
End Sub
#End Region

#Region "CheckHIT_Count"
'Check_HIT
Private Sub Check_HITCounts(ByVal i As Integer)
  ' The element count is checked only for Case1_1 geometry. Without that component the check does
  ' nothing.
  Dim g As Case1Dot1SlabGeometrie = TryCast(locPosition.Geometry.GetComponent(Of Case1Dot1SlabGeometrie)(), Case1Dot1SlabGeometrie)

  If g IsNot Nothing Then
    ' The property name is given as the literal "HIT-Count" rather than through NameOf.
    ValidatingRange(Of Integer)(g.Count, IDList(i), "HIT-Count", My.Resources.CountOfHITElements)
  End If
End Sub
#End Region
#Region "CheckSlabGeometries"
''' <summary>
'''check B for Case12 and Case5 und Case 2
''' less than reference to hHITLaenge with out dehnfuge
''' Case12 :lengthSup+2*DilatationGap ; 150+80=230mm  ; In Case5 with support  Lkx
''' Case2 ;one Case2 Element  230+114=344 mm
''' </summary>
''' <param name="i"></param>
''' <remarks></remarks>
Private Sub Check_SlabGeometrie_B(ByVal i As Integer)
  ' The width that is checked depends on the geometry case. Case1_2 and Case2 check the raw slab
  ' width, and Case5 checks the derived support length.
  Dim B As Double = 0
  Select Case locPosition.Geometry.GeometryCase
    Case "Case1_2"
      Dim g As Case1Dot2SlabGeometrie = TryCast(locPosition.Geometry.GetComponent(Of Case1Dot2SlabGeometrie)(), Case1Dot2SlabGeometrie)
      If g IsNot Nothing Then
        B = g.B(Linear.mm)
        ValidatingRange(Of Double)(B, CurrentSlabLinearUnit, IDList(i), NameOf(g.B), My.Resources.SlabWidth)

      End If
    'Check_Case5
    Case "Case5"
      Dim g As Case5SlabGeometrie = TryCast(locPosition.Geometry.GetComponent(Of Case5SlabGeometrie)(), Case5SlabGeometrie)
      If g IsNot Nothing Then
        ' range min 1-2-3cm dilataion not allowed HIt2
        '  Check_BearingLength  use this 
        B = g.B(Linear.mm) - g.Lkx(Linear.mm) - 80  'support length  will be divided in HitBearingCase5.changeLength() 
        ' For Case5 the remaining support length along X is B minus Lkx minus 80 mm. For example,
        ' B = 1000 and Lkx = 300 give 620 mm, checked against the support X range.
        ValidatingRange(Of Double)(B, CurrentSlabLinearUnit, IDList(i), NameOf(g.B), My.Resources.TheLengthOfSupportX)
      End If

    Case Else 'Case2
      ' Every case other than Case1_2 and Case5 ends up here. If no Case2 geometry component is
      ' found, nothing is checked.
      Dim g As Case2SlabGeometrie = TryCast(locPosition.Geometry.GetComponent(Of Case2SlabGeometrie)(), Case2SlabGeometrie)
      If g IsNot Nothing Then
        B = g.B(Linear.mm)
        ValidatingRange(Of Double)(B, CurrentSlabLinearUnit, IDList(i), NameOf(g.B), My.Resources.SlabWidth)
      End If
  End Select
End Sub

''' <summary>
'''check B for Case12 and Case5 und Case 2
''' less than reference to hHITLaenge with out dehnfuge
''' Case12 :lengthSup+2*DilatationGap ; 150+80=230mm  ; In Case5 with support  Lkx
''' Case2 ;one Case2 Element  230+114=344 mm
''' </summary>
''' <param name="i"></param>
''' <remarks></remarks>
Private Sub Check_SlabGeometrie_L(ByVal i As Integer)
  Dim L As Double = 0
  Select Case locPosition.Geometry.GeometryCase
    'Check_Case52
    Case "Case5"
      Dim g As Case5SlabGeometrie = TryCast(locPosition.Geometry.GetComponent(Of Case5SlabGeometrie)(), Case5SlabGeometrie)
      If g IsNot Nothing Then
        ' Same derivation along Y. For example, L = 1500 and Lky = 400 give 1020 mm, validated as
        ' the support length in Y.
        L = g.L(Linear.mm) - g.Lky(Linear.mm) - 80  'support length  will be divided in HitBearingCase5.changeLength() 
        ValidatingRange(Of Double)(L, CurrentSlabLinearUnit, IDList(i), NameOf(g.L), My.Resources.TheLengthOfSupportY)
      End If

    Case Else 'Case2
      Dim g As Case2SlabGeometrie = TryCast(locPosition.Geometry.GetComponent(Of Case2SlabGeometrie)(), Case2SlabGeometrie)
      If g IsNot Nothing Then
        L = g.L(Linear.mm)
        ValidatingRange(Of Double)(L, CurrentSlabLinearUnit, IDList(i), NameOf(g.L), My.Resources.SlabLength)
      End If
  End Select

End Sub

Private Sub Check_SlabGeometrie_tx(ByVal i As Integer)
  ' tx and ty are validated only when a Case2 geometry component exists, and they use the slab
  ' linear unit.
  Dim g As Case2SlabGeometrie = TryCast(locPosition.Geometry.GetComponent(Of Case2SlabGeometrie)(), Case2SlabGeometrie)
  If g IsNot Nothing Then
    Dim tx As Double = g.tx(Linear.mm)
    ValidatingRange(Of Double)(tx, CurrentSlabLinearUnit, IDList(i), NameOf(g.tx), My.Resources.CalculatedPointOfSupportTx)
  End If
End Sub

Private Sub Check_SlabGeometrie_ty(ByVal i As Integer)
  Dim g As Case2SlabGeometrie = TryCast(locPosition.Geometry.GetComponent(Of Case2SlabGeometrie)(), Case2SlabGeometrie)
  If g IsNot Nothing Then
    Dim ty As Double = g.ty(Linear.mm)
    ValidatingRange(Of Double)(ty, CurrentSlabLinearUnit, IDList(i), NameOf(g.ty), My.Resources.CalculatedPointOfSupportTy)
  End If
End Sub

Private Sub Check_SlabGeometrie_Lk(ByVal i As Integer)
  ' The cantilever check applies only to Case3 geometry.
  Dim g As Case3SlabGeometrie = TryCast(locPosition.Geometry.GetComponent(Of Case3SlabGeometrie)(), Case3SlabGeometrie)
  If g IsNot Nothing Then
    Dim Lk As Double = g.Lk(Linear.mm)
    ValidatingRange(Of Double)(Lk, CurrentSlabLinearUnit, IDList(i), NameOf(g.Lk), My.Resources.SlabCantilever)

    'cantilever <= 2/3 of length
    Dim messageID As Integer
    Dim newMessage As IValidatingMessage
    messageID = 20191
    newMessage = Nothing
    ' The cantilever may be at most two thirds of the slab length, with 0.0001 mm tolerance. For
    ' example, L = 3000 gives a limit of 2000.0001, so Lk = 2000 passes and Lk = 2100 warns under
    ' ID 20191.
    If Lk > g.L(Linear.mm) * 2 / 3 + 0.0001 Then
      newMessage = New ValidatingMessage(messageID.ToString(), GetStatus(HIT.Contract.Status.Warning), String.Format(My.Resources.SlabCantileverMustBeLittler23OfSlabLength))
      newMessage.Token = New ValidatingMessageToken(propertyName)
    End If

    RefreshMessageList(newMessage, messageID)
  End If
End Sub

#End Region

#End Region
#End Region


#Region "Protected Methods"

#End Region

#Region "Public"

''' <summary>
''' The base class is initialised first, and then PointWithinSlab is initialised.
''' </summary>
Public Overrides Sub Init()
  MyBase.Init()
  PointWithinSlab.Init()
End Sub

#End Region

End Class
