' Runs the bearing and load validation checks for the current position, one Check_ method per
' rule. Each method pulls one component from locPosition's Geometry, Bearing or Loads with
' GetComponent, tests it, and reports through RefreshMessageList keyed by an integer id. That id
' comes either from IDList(i) or, for the HIT2 checks, from fixed constants. Passing Nothing for
' an id clears its entry, and passing a message registers it. Plain value limits are delegated to
' ValidatingRange, and placement inside the slab is tested with PointWithinSlab.Check on the two
' end points of each load segment.
Imports SellaVia.Measurement
Imports HIT.Contract
Imports HIT.Project
Imports FentaVan.Extensions
Imports SellaVia.Log
Imports SellaVia.ViewGraphic
Imports SellaVia.Common
Imports System.Drawing

Partial Friend Class ValidatingKernel
    Inherits ValidatingKernelBase
    ''' <summary>
    ''' Flags a notch end that is larger than the smaller of 1.5·h and B/8, or that is negative, for
    ''' bearings that are not one-piece. All values are in the main linear unit. For example, h =
    ''' 200 and B = 1000 give limits 300 and 125, so the limit is 125, and a NotchEnd of 130 is an
    ''' error.
    ''' </summary>
    Private Sub Check_Bearing_NotchEnd(ByVal i As Integer)
        Dim geo As Case2SlabGeometrie = locPosition.Geometry.GetComponent(Of Case2SlabGeometrie)()
        Dim p As hHitGeometry = locPosition.Geometry.GetComponent(Of hHitGeometry)()
        Dim bearing As HitBearingBase = locPosition.Bearing.GetComponent(Of HitBearingBase)()
        Dim id As Integer = Me.IDList(i)
        Dim mcheck As ValidatingMessage = Nothing

        ' If the geometry, the hHitGeometry or the bearing is missing, mcheck stays Nothing, so
        ' the refresh at the end clears this id instead of leaving an old error.
        If geo IsNot Nothing AndAlso p IsNot Nothing AndAlso bearing IsNot Nothing Then
            If bearing.Piece <> BearingPieceType.OnePiece Then
                Dim r2 As Double = p.h(Me.locAppMeasureUnit.MainLinearUnit) * 1.5
                Dim r1 As Double = geo.B(Me.locAppMeasureUnit.MainLinearUnit) * 0.125
                Dim current As Double = bearing.NotchEnd(Me.locAppMeasureUnit.MainLinearUnit)
                ' The limit shown in the message is the same Math.Min value that is compared here,
                ' so the displayed maximum matches the check.
                If current > Math.Min(r2, r1) Then
                    mcheck = New ValidatingMessage(id.ToString, Me.GetStatus(Status.Error),
                                   String.Format(My.Resources.BEARING_NOTCHEND_MAXIMUM_FORMAT,
                                                 Math.Min(r2, r1),
                                                 CType(Me.locAppMeasureUnit.MainLinearUnit, MeasurementUnit).Symbol))
                ElseIf current < 0.0 Then
                    mcheck = New ValidatingMessage(id.ToString, Me.GetStatus(Status.Error),
                                   String.Format(My.Resources.BEARING_NOTCHEND_MINIMUM))
                End If
            End If
        End If
        ' Runs on every path, so a value that now passes removes the message raised earlier for
        ' this id.
        Me.RefreshMessageList(mcheck, id)
    End Sub
#Region "HIT2"
    ''' <summary>
    ''' Delegates the X/Y bearing conflict rule to SelectionBearingValidation, which uses two fixed
    ''' ids per axis. Both ids of an axis are cleared before that axis's message is fetched, so only
    ''' the id carried by the returned message stays set.
    ''' </summary>
    Private Sub Check_HIT2_Bearing_Conflict(ByVal i As Integer)

        Dim bcv As New SelectionBearingValidation(m_serviceContainer, Me.locPosition)
        ' The four ids are set on bcv before GetMessageX and GetMessageY are read, and they are
        ' the same ids that are cleared below.
        bcv.IdErrorX2 = 20352
        bcv.IdErrorY2 = 20353
        bcv.IdErrorX1 = 20350
        bcv.IdErrorY1 = 20351
        ' Both X ids are cleared first, so a message under X1 does not survive when the validation
        ' now reports under X2, or reports nothing.
        Me.RefreshMessageList(Nothing, bcv.IdErrorX1)
        Me.RefreshMessageList(Nothing, bcv.IdErrorX2)
        Dim messageX As IValidatingMessage = bcv.GetMessageX
        If Not messageX Is Nothing Then
            ' The message's ID string is parsed back to an integer to key the list, so it must be
            ' numeric or Integer.Parse throws a FormatException.
            Me.RefreshMessageList(messageX, Integer.Parse(messageX.ID))
        End If

        Me.RefreshMessageList(Nothing, bcv.IdErrorY1)
        Me.RefreshMessageList(Nothing, bcv.IdErrorY2)
        Dim messageY As IValidatingMessage = bcv.GetMessageY
        If Not messageY Is Nothing Then
            Me.RefreshMessageList(messageY, Integer.Parse(messageY.ID))
        End If
    End Sub 'HIT2
    ''' <summary>
    ''' Under a design code whose ID contains "HIT2", checks that each multi-part bearing part
    ''' length, rounded to whole mm, is a multiple of 250 mm. Failing parts are listed by 1-based
    ''' position in one message under the fixed id 20360. For example, lengths 1000 and 1130 mm give
    ''' 1130 Mod 250 = 130, so part 2 is listed.
    ''' </summary>
    Private Sub Check_HIT2_Bearing_Length(ByVal i As Integer)
        Dim id As Integer = 20360
        Dim bv As New BearingValidation(m_serviceContainer, id, Me.locPosition)

        Dim bearing2 As HitBearingCase2 = Me.locPosition.Bearing.GetComponent(Of HitBearingCase2)()
        Dim bearing3 As HitBearingCase3 = Me.locPosition.Bearing.GetComponent(Of HitBearingCase3)()
        Dim bearing6 As HitBearingCase6 = Me.locPosition.Bearing.GetComponent(Of HitBearingCase6)()

        Dim BearingParts As BearingPartList = Nothing

        ' The X parts are chosen in a fixed order: Case2, then Case6, then Case3. Each source is
        ' skipped when it is missing or one-piece, and BearingParts stays Nothing when none
        ' qualifies.
        If bearing2 Is Nothing OrElse bearing2.Piece = BearingPieceType.OnePiece Then
            BearingParts = Nothing
        Else
            BearingParts = bearing2.XBearingParts
        End If

        If BearingParts Is Nothing Then
            If (bearing6 Is Nothing) OrElse (bearing6.Piece = BearingPieceType.OnePiece) Then
                BearingParts = Nothing
            Else
                BearingParts = bearing6.XBearingParts
            End If
        End If

        If (BearingParts Is Nothing) AndAlso Not (bearing3 Is Nothing) AndAlso Not (bearing3.Piece = BearingPieceType.OnePiece) Then
            BearingParts = bearing3.XBearingParts
        End If

        Dim msg As ValidatingMessage = Nothing
        Dim locXID As New List(Of Integer)
        Dim locYID As New List(Of Integer)

        Dim designCode As IDesignCodeService = m_serviceContainer.GetService(Of IDesignCodeService)()
        Dim checkStatus As Status = Status.Error
        ' With CustomFit waste optimization the same finding is reported as a Warning instead of
        ' an Error.
        If locPosition.GeneralStatements.UsableElements.ElementsCuttingWasteOptimization = EElementsCuttingWasteOptimization.CustomFit Then
            checkStatus = Contract.Status.Warning
        End If
        locXID.Clear()


        If msg Is Nothing Then
            ' The design code is matched by substring, so any code ID containing "HIT2" enables
            ' the length rule. Otherwise both lists stay empty and the id is cleared below.
            If Not (BearingParts Is Nothing) AndAlso designCode.Code.ID.Contains("HIT2") Then
                For pi As Integer = 0 To BearingParts.Count - 1
                    ' Rounding to whole millimetres before Mod makes a value such as 999.9999
                    ' count as 1000, which passes (1000 Mod 250 = 0).
                    If (Math.Round(BearingParts(pi).l(Linear.mm)) Mod 250.0) <> 0.0 Then
                        locXID.Add(pi + 1)
                    End If
                Next

                ' Y parts are taken from the Case3 component whenever it exists, even when the X
                ' list came from Case2 or Case6, and its Piece value is not tested here.
                If Not (bearing3 Is Nothing) Then
                    BearingParts = bearing3.YBearingParts
                    For pi As Integer = 0 To BearingParts.Count - 1
                        If (Math.Round(BearingParts(pi).l(Linear.mm)) Mod 250.0) <> 0.0 Then
                            locYID.Add(pi + 1)
                        End If
                    Next
                End If

            End If

            ' The resource format takes the axis letter, 25 cm converted to and formatted in the
            ' slab unit, and the unit symbol. The failing part numbers are then appended.
            If locXID.Count > 0 Then
                msg = New ValidatingMessage(id.ToString, Me.GetStatus(checkStatus),
                                               String.Format(My.Resources.TheLengthsOfTheFollowingBearingsMustBeAMul,
                                                             "x",
                                                             Linear.Convert(25.0, Linear.cm, CurrentSlabLinearUnit).ToString(locAppMeasureUnit.Format(CurrentSlabLinearUnit)),
                                                             CType(CurrentSlabLinearUnit, MeasurementUnit).Symbol))
                For Each item As Integer In locXID
                    ' A separator is added unless the trimmed text ends with ":". With a format
                    ' ending in ":" and failures 2 and 5, the text becomes "...:2, 5". Without
                    ' that colon, the first number would also get a leading comma.
                    If Not msg.Text.Trim.EndsWith(":") Then
                        msg.Text += ", "
                    End If
                    msg.Text += item.ToString
                Next

            End If
            If locYID.Count > 0 Then

                ' When only Y parts fail, the Y text starts a new message. When X parts also
                ' failed, the Y section is appended to the same message, so one id carries both
                ' axes.
                If msg Is Nothing Then
                    msg = New ValidatingMessage(id.ToString, Me.GetStatus(checkStatus),
                                               String.Format(My.Resources.TheLengthsOfTheFollowingBearingsMustBeAMul,
                                                             "y",
                                                             Linear.Convert(25.0, Linear.cm, CurrentSlabLinearUnit).ToString(locAppMeasureUnit.Format(CurrentSlabLinearUnit)),
                                                             CType(CurrentSlabLinearUnit, MeasurementUnit).Symbol))
                Else
                    ' After the newline and the Y heading are appended, the colon test below sees
                    ' the Y heading's colon, so Y numbering restarts without a leading comma.
                    msg.Text += Environment.NewLine + " "
                    msg.Text += String.Format(My.Resources.TheLengthsOfTheFollowingBearingsMustBeAMul,
                                              "y",
                                              Linear.Convert(25.0, Linear.cm, CurrentSlabLinearUnit).ToString(locAppMeasureUnit.Format(CurrentSlabLinearUnit)),
                                              CType(CurrentSlabLinearUnit, MeasurementUnit).Symbol)
                End If

                For Each item As Integer In locYID
                    If Not msg.Text.Trim.EndsWith(":") Then
                        msg.Text += ", "
                    End If
                    msg.Text += item.ToString
                Next

            End If

        End If

        ' The id is cleared before msg is set, so a passing check (msg Nothing) leaves no entry,
        ' and a failing check replaces the old text.
        Me.RefreshMessageList(Nothing, id)
        Me.RefreshMessageList(msg, id)
    End Sub 'HIT2
    ''' <summary>
    ''' Flags HIT2 bearing parts whose class is not C0, C6 or Custom and whose length is at most 25
    ''' cm. X parts are chosen with the same Case2, Case6, Case3 fallback as the length check. Y
    ''' part numbers continue after the X count, so with 4 X parts the first Y part is reported as
    ''' 5.
    ''' </summary>
    Private Sub Check_HIT2_Bearing_MinLength(ByVal i As Integer)
        ' The fallback below repeats the Case2, Case6, Case3 order used in
        ' Check_HIT2_Bearing_Length, so both checks look at the same X list.
        Dim minbv As New MinBearingLengthValidation(m_serviceContainer, Me.locPosition)

        Dim localPointLoad As HitBearingCase2 = Me.locPosition.Bearing.GetComponent(Of HitBearingCase2)()
        Dim p3 As HitBearingCase3 = Me.locPosition.Bearing.GetComponent(Of HitBearingCase3)()
        Dim p6 As HitBearingCase6 = Me.locPosition.Bearing.GetComponent(Of HitBearingCase6)()

        Dim BearingParts As BearingPartList = Nothing

        If localPointLoad Is Nothing OrElse localPointLoad.Piece = BearingPieceType.OnePiece Then
            BearingParts = Nothing
        Else
            BearingParts = localPointLoad.XBearingParts
        End If

        If BearingParts Is Nothing Then
            If (p6 Is Nothing) OrElse (p6.Piece = BearingPieceType.OnePiece) Then
                BearingParts = Nothing
            Else
                BearingParts = p6.XBearingParts
            End If
        End If

        If (BearingParts Is Nothing) AndAlso Not (p3 Is Nothing) AndAlso Not (p3.Piece = BearingPieceType.OnePiece) Then
            BearingParts = p3.XBearingParts
        End If
        Dim id As Integer = 20370
        Dim msg As ValidatingMessage = Nothing
        Dim locIndexL0350 As New List(Of Integer)
        Dim locMinLength As Double = 25.0
        Dim designCode As IDesignCodeService = m_serviceContainer.GetService(Of IDesignCodeService)()
        ' The predicate stays Nothing outside HIT2, which skips both loops, leaves the list empty
        ' and clears id 20370.
        Dim isHIT2MinLength As Func(Of IBearingPart, Boolean) = Nothing

        If designCode.Code.ID.Contains("HIT2") Then
            isHIT2MinLength = Function(p As IBearingPart) As Boolean
                                  ' The comparison is inclusive, so a part exactly 25 cm long is
                                  ' reported. Custom, C0 and C6 parts are never reported.
                                  Return (p.ClassType <> BearingClassType.C0) AndAlso (p.ClassType <> BearingClassType.C6) AndAlso ((p.ClassType <> BearingClassType.Custom) AndAlso (p.l(Linear.cm) <= locMinLength))
                              End Function
        End If

        If Not BearingParts Is Nothing AndAlso Not isHIT2MinLength Is Nothing Then

            For n As Integer = 0 To BearingParts.Count - 1
                If isHIT2MinLength(BearingParts(n)) Then
                    locIndexL0350.Add(n + 1)
                End If
            Next

            If Not p3 Is Nothing Then
                BearingParts = p3.YBearingParts
                For n As Integer = 0 To BearingParts.Count - 1
                    If isHIT2MinLength(BearingParts(n)) Then
                        ' The offset uses the Case3 X count even when the X parts checked above
                        ' came from Case2 or Case6.
                        locIndexL0350.Add((p3.XBearingParts.Count + n + 1))
                    End If
                Next

            End If

        End If



        ' The message shows the 25 cm minimum converted to the slab unit, followed by the failing
        ' part numbers joined with the same colon and comma rule as the length check.
        If locIndexL0350.Count > 0 Then
            msg = New ValidatingMessage(id.ToString, Me.GetStatus(Status.Error),
                                       String.Format(My.Resources.TheLengthsOfTheFollowingBearingsAreSmallAs,
                                                     Linear.Convert(locMinLength, Linear.cm, CurrentSlabLinearUnit).ToString(locAppMeasureUnit.Format(CurrentSlabLinearUnit)),
                                                     CType(CurrentSlabLinearUnit, MeasurementUnit).Symbol))
            For Each item As Integer In locIndexL0350
                If Not msg.Text.Trim.EndsWith(":") Then
                    msg.Text += ", "
                End If
                msg.Text += item.ToString
            Next
        End If
        ' Nothing is passed when no part fails, which removes an earlier minimum-length message
        ' for this id.
        Me.RefreshMessageList(msg, id)
    End Sub 'HIT2
#End Region

    ''' <summary>
    ''' The value is read in a fixed base unit (kN/m here) and passed together with the current
    ''' display unit, the IDList id, a key and a description. ValidatingRange then does the limit
    ''' test and the message handling. When the component is missing, no refresh happens for the id.
    ''' </summary>
    Private Sub Check_LoadsMomentAndShearforce_q(ByVal i As Integer)
        Dim loads As LoadsMomentAndShearforce = locPosition.Loads.GetComponent(Of LoadsMomentAndShearforce)()
        If Not loads Is Nothing Then
            Me.ValidatingRange(Of Double)(loads.q(Lineload.kN_m), Me.CurrentLineloadUnit, Me.IDList(i), "q", My.Resources.ValueOfAtcShearforce)
        End If
    End Sub
    ''' <summary>
    ''' Same pattern for the line moment, read in kNm/m and displayed in the current line-moment
    ''' unit.
    ''' </summary>
    Private Sub Check_LoadsMomentAndShearforce_m(ByVal i As Integer)
        Dim loads As LoadsMomentAndShearforce = locPosition.Loads.GetComponent(Of LoadsMomentAndShearforce)()
        If Not loads Is Nothing Then
            Me.ValidatingRange(Of Double)(loads.m(LineMoment.kNm_m), Me.CurrentLineMomentUnit, Me.IDList(i), "m", My.Resources.ValueOfAtcMoment)
        End If
    End Sub
    ''' <summary>
    ''' The LoadsCase4To6 checks read surface loads in kN/m², line loads in kN/m and moments in
    ''' kNm/m. Each is compared against the limits registered under its key.
    ''' </summary>
    Private Sub Check_Loads_gSlab(ByVal i As Integer)
        Dim loads As LoadsCase4To6 = locPosition.Loads.GetComponent(Of LoadsCase4To6)()
        If Not loads Is Nothing Then
            Me.ValidatingRange(Of Double)(loads.gSlab(Distributedload.kN_m2), Me.CurrentDistributedloadUnit, Me.IDList(i), "gk_slab", My.Resources.ValueOfDeadLoadOfSlab)
        End If
    End Sub
    Private Sub Check_Loads_p(ByVal i As Integer)
        Dim loads As LoadsCase4To6 = locPosition.Loads.GetComponent(Of LoadsCase4To6)()
        If Not loads Is Nothing Then
            Me.ValidatingRange(Of Double)(loads.p(Distributedload.kN_m2), Me.CurrentDistributedloadUnit, Me.IDList(i), "qk_slab", My.Resources.ValueOfLiveLoadOfSlab)
        End If
    End Sub
    ''' <summary>
    ''' The balustrade weight is a line load, so it uses the line-load display unit rather than the
    ''' distributed-load unit used for the slab loads above.
    ''' </summary>
    Private Sub Check_Loads_g_Bal(ByVal i As Integer)
        Dim loads As LoadsCase4To6 = locPosition.Loads.GetComponent(Of LoadsCase4To6)()
        If Not loads Is Nothing Then
            Me.ValidatingRange(Of Double)(loads.gBal(Lineload.kN_m), Me.CurrentLineloadUnit, Me.IDList(i), "gk_Bal", My.Resources.WeightOfBalustrade)
        End If
    End Sub
    Private Sub Check_Loads_mR(ByVal i As Integer)
        Dim loads As LoadsCase4To6 = locPosition.Loads.GetComponent(Of LoadsCase4To6)()
        If Not loads Is Nothing Then
            Me.ValidatingRange(Of Double)(loads.mR(LineMoment.kNm_m), Me.CurrentLineMomentUnit, Me.IDList(i), "mk", My.Resources.ValueOfEdgeMoment)
        End If
    End Sub
    Private Sub Check_Loads_gCover(ByVal i As Integer)
        Dim loads As LoadsCase4To6 = locPosition.Loads.GetComponent(Of LoadsCase4To6)()
        If Not loads Is Nothing Then
            Me.ValidatingRange(Of Double)(loads.gCover(Distributedload.kN_m2), Me.CurrentDistributedloadUnit, Me.IDList(i), "gk_cover", My.Resources.WeightOfCovering)
        End If
    End Sub
    ''' <summary>
    ''' Snow load comes from a separate SnowLoad component and is checked as a distributed load
    ''' under the key "s0".
    ''' </summary>
    Private Sub Check_Loads_s0(ByVal i As Integer)
        Dim snowLoad As SnowLoad = locPosition.Loads.GetComponent(Of SnowLoad)()
        If Not snowLoad Is Nothing Then
            Me.ValidatingRange(Of Double)(snowLoad.s0(Distributedload.kN_m2), Me.CurrentDistributedloadUnit, Me.IDList(i), "s0", My.Resources.ValueOfSnowLoad)
        End If
    End Sub

    ''' <summary>
    ''' Load train values come from the LoadTrain component. The lengths a and l are read in mm and
    ''' shown in the slab linear unit.
    ''' </summary>
    Private Sub Check_LoadTrain_q(ByVal i As Integer)
        Dim loadTrain As LoadTrain = locPosition.Loads.GetComponent(Of LoadTrain)()
        If Not loadTrain Is Nothing Then
            Me.ValidatingRange(Of Double)(loadTrain.q(Lineload.kN_m), Me.CurrentLineloadUnit, Me.IDList(i), "q_LoadTrain", My.Resources.ValueOfLoadArrangement)
        End If
    End Sub
    Private Sub Check_LoadTrain_a(ByVal i As Integer)
        Dim loadTrain As LoadTrain = locPosition.Loads.GetComponent(Of LoadTrain)()
        If Not loadTrain Is Nothing Then
            Me.ValidatingRange(Of Double)(loadTrain.a(Linear.mm), Me.CurrentSlabLinearUnit, Me.IDList(i), "a_LoadTrain", My.Resources.ValueOfLoadArrangementEdgeDistance)
        End If
    End Sub
    Private Sub Check_LoadTrain_l(ByVal i As Integer)
        Dim loadTrain As LoadTrain = locPosition.Loads.GetComponent(Of LoadTrain)()
        If Not loadTrain Is Nothing Then
            Me.ValidatingRange(Of Double)(loadTrain.l(Linear.mm), Me.CurrentSlabLinearUnit, Me.IDList(i), "l_LoadTrain", My.Resources.ValueOfLoadArrangementLength)
        End If
    End Sub
    ''' <summary>
    ''' Models the load train as a segment from (0, a) running length l along x, and requires both
    ''' end points to be inside the slab. For Case4 and Case5 a second segment is also tested, at x
    ''' = B − a, running from y = 0 to y = l.
    ''' </summary>
    Private Sub Check_LoadTrain_OutSide(ByVal i As Integer)
        Dim loadTrain As LoadTrain = locPosition.Loads.GetComponent(Of LoadTrain)()
        If Not loadTrain Is Nothing Then
            Dim id As Integer = Me.IDList(i)
            Dim mcheck As IValidatingMessage = Nothing
            Dim measure_1 As New PointF(0, loadTrain.a(Linear.mm))
            Dim measure_2 As New PointF()
            measure_2 = New PointF(measure_1.X + loadTrain.l(Linear.mm), measure_1.Y)
            Dim p1Inside As Boolean = PointWithinSlab.Check(measure_1.X, measure_1.Y)
            Dim p2Inside As Boolean = PointWithinSlab.Check(measure_2.X, measure_2.Y)
            ' Both end flags are evaluated. A failure on either end, or on both, raises the same
            ' error.
            If Not (p1Inside And p2Inside) Then
                mcheck = New ValidatingMessage(id.ToString, Me.GetStatus(Status.Error),
                                               String.Format(My.Resources.LoadTrainIsCompletelyOrPartiallyLocatedOutsideOfTheSlab))
                ' The token index tells which end is outside: 0 when the start point is outside, 1
                ' when only the end point is outside. For example, a start inside and an end
                ' outside give 1.
                Dim i0 As Integer = 0
                If p1Inside Then
                    i0 = 1
                End If
                mcheck.Token = New ValidatingMessageIndexToken(Me.propertyName, i0)
                ' Clears any entry for this id before the message is registered by the final
                ' refresh call.
                Me.RefreshMessageList(Nothing, id)
            End If

            ' GeometryCase is matched by string, so only the exact values "Case4" and "Case5"
            ' trigger the mirrored second segment.
            Select Case locPosition.Geometry.GeometryCase
                Case "Case4", "Case5"
                    Dim geo As Case2SlabGeometrie = locPosition.Geometry.GetComponent(Of Case2SlabGeometrie)()
                    If Not geo Is Nothing Then
                        ' For example, B = 3000 mm and a = 500 mm place the second segment from
                        ' (2500, 0) to (2500, l).
                        measure_1 = New PointF(geo.B(Linear.mm) - loadTrain.a(Linear.mm), 0)
                        measure_2 = New PointF(measure_1.X, measure_1.Y + loadTrain.l(Linear.mm))
                        p1Inside = PointWithinSlab.Check(measure_1.X, measure_1.Y)
                        p2Inside = PointWithinSlab.Check(measure_2.X, measure_2.Y)
                        ' mcheck is replaced only when this second segment fails. If only the
                        ' first segment failed, its message and token are kept.
                        If Not (p1Inside And p2Inside) Then
                            mcheck = New ValidatingMessage(id.ToString, Me.GetStatus(Status.Error),
                                                           String.Format(My.Resources.LoadTrainIsCompletelyOrPartiallyLocatedOutsideOfTheSlab))
                            Dim i0 As Integer = 0
                            If p1Inside Then
                                i0 = 1
                            End If
                            mcheck.Token = New ValidatingMessageIndexToken(Me.propertyName, i0)
                            Me.RefreshMessageList(Nothing, id)
                        End If
                    End If
            End Select

            ' Nothing is passed when both segments are inside, which clears the id.
            Me.RefreshMessageList(mcheck, id)
        End If
    End Sub
    ''' <summary>
    ''' Checks the x value of each additional line load, passing the load's index j to
    ''' ValidatingRange. The loop stops at the first load for which ValidatingRange returns False,
    ''' keeping that result. The id is cleared only after every load passes, including when the list
    ''' is empty.
    ''' </summary>
    Private Sub Check_AddLineLoad_x(ByVal i As Integer)
        Dim loads As LoadsCase4To6 = locPosition.Loads.GetComponent(Of LoadsCase4To6)()
        If Not loads Is Nothing Then
            For j = 0 To loads.ExtraLineLoadList.Count - 1
                If Not Me.ValidatingRange(Of Double)(loads.ExtraLineLoadList(j).x(Linear.mm), Me.CurrentSlabLinearUnit, Me.IDList(i), "x_AddLineLoad", My.Resources.TheXValueOfTheAdditionalLineLoad, j) Then Exit Sub
            Next
            Me.RefreshMessageList(Nothing, Me.IDList(i))
        End If
    End Sub
    ''' <summary>
    ''' Same per-load loop for the y coordinate, with the same early exit and the same clearing once
    ''' all loads pass.
    ''' </summary>
    Private Sub Check_AddLineLoad_y(ByVal i As Integer)
        Dim loads As LoadsCase4To6 = locPosition.Loads.GetComponent(Of LoadsCase4To6)()
        If Not loads Is Nothing Then
            For j = 0 To loads.ExtraLineLoadList.Count - 1
                If Not Me.ValidatingRange(Of Double)(loads.ExtraLineLoadList(j).y(Linear.mm), Me.CurrentSlabLinearUnit, Me.IDList(i), "y_AddLineLoad", My.Resources.TheYValueOfTheAdditionalLineLoad, j) Then Exit Sub

            Next
            Me.RefreshMessageList(Nothing, Me.IDList(i))
        End If
    End Sub
    ''' <summary>
    ''' Same per-load loop for the length l, read in mm.
    ''' </summary>
    Private Sub Check_AddLineLoad_l(ByVal i As Integer)
        Dim loads As LoadsCase4To6 = locPosition.Loads.GetComponent(Of LoadsCase4To6)()
        If Not loads Is Nothing Then
            For j = 0 To loads.ExtraLineLoadList.Count - 1
                If Not Me.ValidatingRange(Of Double)(loads.ExtraLineLoadList(j).l(Linear.mm), Me.CurrentSlabLinearUnit, Me.IDList(i), "l_AddLineLoad", My.Resources.TheLengthOfTheAdditionalLineLoad, j) Then Exit Sub
            Next
            Me.RefreshMessageList(Nothing, Me.IDList(i))
        End If
    End Sub
    ''' <summary>
    ''' Checks the dead-load part g of each additional line load in kN/m, using the same early exit
    ''' on the first failing index.
    ''' </summary>
    Private Sub Check_AddLineLoad_q(ByVal i As Integer)
        Dim loads As LoadsCase4To6 = locPosition.Loads.GetComponent(Of LoadsCase4To6)()
        If Not loads Is Nothing Then
            For j = 0 To loads.ExtraLineLoadList.Count - 1
                If Not Me.ValidatingRange(Of Double)(loads.ExtraLineLoadList(j).g(Lineload.kN_m), Me.CurrentLineloadUnit, Me.IDList(i), "q_AddLineLoad", My.Resources.ValueOfTheAdditionalLineDeadLoad, j) Then Exit Sub
            Next
            Me.RefreshMessageList(Nothing, Me.IDList(i))
        End If
    End Sub
    ''' <summary>
    ''' Checks the live-load part p of each additional line load in kN/m with the same loop and
    ''' early exit.
    ''' </summary>
    Private Sub Check_AddLineLoad_p(ByVal i As Integer)
        Dim loads As LoadsCase4To6 = locPosition.Loads.GetComponent(Of LoadsCase4To6)()
        If Not loads Is Nothing Then
            For j = 0 To loads.ExtraLineLoadList.Count - 1
                If Not Me.ValidatingRange(Of Double)(loads.ExtraLineLoadList(j).p(Lineload.kN_m), Me.CurrentLineloadUnit, Me.IDList(i), "q_AddLineLoad", My.Resources.ValueOfTheAdditionalLineLiveLoad, j) Then Exit Sub
            Next
            Me.RefreshMessageList(Nothing, Me.IDList(i))
        End If
    End Sub
    ''' <summary>
    ''' Treats each additional line load as a segment from (x, y) of length l along its Direction,
    ''' and stops at the first load that has an end outside the slab. That load's index j goes into
    ''' the token. A Direction other than x or y leaves the end point at the origin.
    ''' </summary>
    Private Sub Check_AddLineLoad_OutSide(ByVal i As Integer)
        Dim loads As LoadsCase4To6 = locPosition.Loads.GetComponent(Of LoadsCase4To6)()
        If Not loads Is Nothing Then
            Dim id As Integer = Me.IDList(i)
            Dim mcheck As IValidatingMessage = Nothing

            For j = 0 To loads.ExtraLineLoadList.Count - 1

                Dim measure_1 As New PointF(loads.ExtraLineLoadList(j).x(Linear.mm), loads.ExtraLineLoadList(j).y(Linear.mm))
                Dim measure_2 As New PointF()
                Select Case loads.ExtraLineLoadList(j).Direction
                    Case ExtraLineLoad.DirectionType.x
                        measure_2 = New PointF(measure_1.X + loads.ExtraLineLoadList(j).l(Linear.mm), measure_1.Y)
                    Case ExtraLineLoad.DirectionType.y
                        measure_2 = New PointF(measure_1.X, measure_1.Y + loads.ExtraLineLoadList(j).l(Linear.mm))
                End Select
                Dim p1Inside As Boolean = PointWithinSlab.Check(measure_1.X, measure_1.Y)
                Dim p2Inside As Boolean = PointWithinSlab.Check(measure_2.X, measure_2.Y)
                ' Only the first load found outside is reported, since Exit For follows. Loads
                ' later in the list are not examined on that call.
                If Not (p1Inside And p2Inside) Then
                    mcheck = New ValidatingMessage(id.ToString, Me.GetStatus(Status.Error), String.Format(My.Resources.OneOrMoreLineLoadsAreCompletelyOrPartiallyLocatedOutsideOfTheSlab))
                    mcheck.Token = New ValidatingMessageIndexToken(Me.propertyName, j)
                    Me.RefreshMessageList(Nothing, id)
                    Exit For
                End If

            Next

            ' mcheck is Nothing when every segment lies inside, so the id is cleared.
            Me.RefreshMessageList(mcheck, id)
        End If
    End Sub
    ''' <summary>
    ''' Partial safety factors are dimensionless, so they use the ValidatingRange overload without a
    ''' display unit. Each of these checks passes the key "PSF".
    ''' </summary>
    Private Sub Check_PartialSafetyFactor_g(ByVal i As Integer)
        Dim r As PartialSafetyFactor_gp = locPosition.Loads.GetComponent(Of PartialSafetyFactor_gp)()
        If Not r Is Nothing Then
            Me.ValidatingRange(Of Double)(r.g, Me.IDList(i), "PSF", My.Resources.ValueOfDeadLoadPartialSafetyFactor)
        End If
    End Sub
    Private Sub Check_PartialSafetyFactor_p(ByVal i As Integer)
        Dim r As PartialSafetyFactor_gp = locPosition.Loads.GetComponent(Of PartialSafetyFactor_gp)()
        If Not r Is Nothing Then
            Me.ValidatingRange(Of Double)(r.p, Me.IDList(i), "PSF", My.Resources.ValueOfLiveLoadPartialSafetyFactor)
        End If
    End Sub
    ''' <summary>
    ''' The NL factors gg and mf come from the PartialSafetyFactor_NL component. When that component
    ''' is missing, nothing is refreshed.
    ''' </summary>
    Private Sub Check_PartialSafetyFactor_gg(ByVal i As Integer)
        Dim r As PartialSafetyFactor_NL = locPosition.Loads.GetComponent(Of PartialSafetyFactor_NL)()
        If Not r Is Nothing Then
            Me.ValidatingRange(Of Double)(r.gg, Me.IDList(i), "PSF", My.Resources.ValueOfExclusivelyDeadLoadPartialSafetyFactor)
        End If
    End Sub
    Private Sub Check_PartialSafetyFactor_mf(ByVal i As Integer)
        Dim r As PartialSafetyFactor_NL = locPosition.Loads.GetComponent(Of PartialSafetyFactor_NL)()
        If Not r Is Nothing Then
            Me.ValidatingRange(Of Double)(r.mf, Me.IDList(i), "PSF", My.Resources.ValueOfCurrentFactor)
        End If
    End Sub
    ''' <summary>
    ''' The slab dead-load factor comes from PartialSafetyFactor_PL and is checked under the same
    ''' "PSF" key.
    ''' </summary>
    Private Sub Check_PartialSafetyFactor_PL_gSlab(ByVal i As Integer)
        Dim r As PartialSafetyFactor_PL = locPosition.Loads.GetComponent(Of PartialSafetyFactor_PL)()
        If Not r Is Nothing Then
            Me.ValidatingRange(Of Double)(r.gSlab, Me.IDList(i), "PSF", My.Resources.ValueOfSlabDeadLoadPartialSafetyFactor)
        End If
    End Sub
End Class
