' Validation checks for a position's slab geometry and bearing input. Each check reads one
' geometry or bearing component from locPosition, measures values in millimetres or fixed
' stiffness units, and compares them with fixed limits, a configured range or a database lookup. A
' failing check builds a ValidatingMessage with a status, localized text in the current display
' unit, and often a token naming propertyName. The result, or Nothing, then goes to
' RefreshMessageList under a message id, which is usually IDList(i), plus IDList(i)+1 for checks
' that cover both directions. Plain range checks go to ValidatingRange, while the bearing checks
' walk XBearingParts and, for HitBearingCase3, YBearingParts.
Imports FentaVan.Extensions
Imports SellaVia.Common
Imports SellaVia.Data
Imports SellaVia.Log
Imports SellaVia.Measurement
Imports HIT.Contract
Imports HIT.Project

Partial Friend Class ValidatingKernel
    Inherits ValidatingKernelBase

    ''' <summary>
    ''' 检查悬臂宽Lkx
    ''' </summary>
    ''' <param name="i"></param>
    ''' <remarks></remarks>
    Private Sub Check_SlabGeometrie_Lkx(ByVal i As Integer)
        ' The check applies only when the geometry carries a Case5 slab component; otherwise
        ' neither message id is refreshed.
        Dim slab As Case5SlabGeometrie = Me.locPosition.Geometry.GetComponent(Of Case5SlabGeometrie)()

        If Not slab Is Nothing Then

            Dim Lkx = slab.Lkx(Linear.mm)

            Me.ValidatingRange(Lkx, Me.CurrentSlabLinearUnit, Me.IDList(i), "Lkx",
                               My.Resources.LkxSlabCantilever)


            ' The fixed id 20201 holds the cantilever-versus-width result, separate from the range
            ' message under IDList(i).
            Dim msgId = 20201
            Dim msg As IValidatingMessage = Nothing

            ' Lkx may be at most B − 1080 mm, and the 0.0001 mm margin lets equal values pass. For
            ' example, B = 3000 mm gives a limit of 1920 mm: Lkx = 1920 passes, Lkx = 1925 fails,
            ' and the message shows 1920 mm in the slab unit.
            If Lkx > (slab.B(Linear.mm) - 80 + 0.0001) - 1000 Then
                msg = New ValidatingMessage(msgId.ToString(), GetStatus(Status.Failed),
                                          String.Format(My.Resources.SupportLengthXIsLessThanTheMinimumLength,
                                                MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(slab.B(Linear.mm) - 1080,
                                                                                Linear.mm, Me.CurrentSlabLinearUnit),
                                                                                Me.CurrentSlabLinearUnit.Symbol))
                msg.Token = New ValidatingMessageToken(Me.propertyName)
            End If

            Me.RefreshMessageList(msg, msgId)

        End If
    End Sub

    ''' <summary>
    ''' 检查悬臂宽Lky
    ''' </summary>
    ''' <param name="i"></param>
    ''' <remarks></remarks>
    Private Sub Check_SlabGeometrie_Lky(ByVal i As Integer)
        Dim slab As Case5SlabGeometrie = Me.locPosition.Geometry.GetComponent(Of Case5SlabGeometrie)()

        If Not slab Is Nothing Then

            Dim Lky = slab.Lky(Linear.mm)

            Me.ValidatingRange(Lky, Me.CurrentSlabLinearUnit, Me.IDList(i), "Lky",
                               My.Resources.LkySlabCantilever)


            ' Mirrors the Lkx check along L with the fixed id 20211. For example, L = 2500 mm
            ' allows Lky up to 1420 mm.
            Dim msgId = 20211
            Dim msg As IValidatingMessage = Nothing
            If Lky > (slab.L(Linear.mm) - 80 + 0.0001) - 1000 Then
                msg = New ValidatingMessage(msgId.ToString(), GetStatus(Status.Failed),
                                          String.Format(My.Resources.SupportLengthYLessThanTheMinimumLength,
                                                MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(slab.L(Linear.mm) - 1080,
                                                                                Linear.mm, Me.CurrentSlabLinearUnit),
                                                                                Me.CurrentSlabLinearUnit.Symbol))
                msg.Token = New ValidatingMessageToken(Me.propertyName)
            End If

            Me.RefreshMessageList(msg, msgId)
        End If
    End Sub

    ''' <summary>
    ''' 檢查 C6 的 斜壁長度 Lst >= 500 mm
    ''' </summary>
    ''' <param name="i"></param>
    ''' <remarks></remarks>
    Private Sub Check_SlabGeometrie_LSt(ByVal i As Integer)

        ' IDList(i) carries the minimum-span result and IDList(i)+1 carries the
        ' span-versus-slab-length result.
        Dim msgId = IDList(i)

        Dim slab As Case6SlabGeometrie = Me.locPosition.Geometry.GetComponent(Of Case6SlabGeometrie)()

        ' Without Case6 geometry, both ids are refreshed with Nothing.
        If slab Is Nothing Then
            Me.RefreshMessageList(Nothing, msgId)
            Me.RefreshMessageList(Nothing, msgId + 1)
        Else
            Dim Lst As Double = slab.LSt(Linear.mm)
            Dim msg As IValidatingMessage = Nothing

            ' The span must be at least 500 mm, less a 0.0001 mm tolerance, so 499.9 mm fails and
            ' 500 mm passes.
            If Lst < 500 - 0.0001 Then
                Dim str1 As String
                Dim str2 As String
                Dim str As String

                ' Both the 0.5 m limit and the actual span are formatted in the application's slab
                ' unit, so the message shows them side by side in one unit.
                str1 = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(0.5, Linear.m).ToString(Me.locAppMeasureUnit.SlabLinearUnit, True)

                str2 = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(Lst, Linear.mm).ToString(Me.locAppMeasureUnit.SlabLinearUnit, True)

                str = String.Format(My.Resources.ValueHasToBeAtLeastFormat, My.Resources.TheSpanLength, str1, str2)

                msg = New ValidatingMessage(msgId.ToString(), GetStatus(Status.Failed), str)

            End If

            Me.RefreshMessageList(msg, msgId)

            msgId += 1

            Dim msg2 As IValidatingMessage = Nothing

            ' The span may exceed the slab length L by at most 0.0001 mm. For example, L = 4000 mm
            ' with Lst = 4000.5 mm fails.
            If (Lst > slab.L(Linear.mm) + 0.0001) Then

                msg2 = New ValidatingMessage(msgId.ToString(), GetStatus(Status.Failed), String.Format(My.Resources.SpanLengthLittlerSlabLength))

                msg2.Token = New ValidatingMessageToken(Me.propertyName)

            End If

            Me.RefreshMessageList(msg2, msgId)


        End If

    End Sub

    ''' <summary>
    ''' 检查 混凝土计算保护层
    ''' </summary>
    ''' <param name="i"></param>
    ''' <remarks></remarks>
    Private Sub Check_SlabGeometrie_nom_c(ByVal i As Integer)
        Dim slab As CaseSlabGeomerie = Me.locPosition.Geometry.GetComponent(Of CaseSlabGeomerie)()

        If Not slab Is Nothing Then
            ' CInt rounds the cover to whole millimetres with halfway values going to even, so
            ' 32.5 becomes 32 and 32.6 becomes 33 before the range check.
            Me.ValidatingRange(CInt(slab.nomC(Linear.mm)), Me.CurrentMainLinearUnit, Me.IDList(i), "nom c",
                               My.Resources.ValueOfConcreteCover)
        End If
    End Sub

    ''' <summary>
    ''' 检查 上弹簧 Cvz
    ''' </summary>
    ''' <param name="i"></param>
    ''' <remarks></remarks>
    Private Sub Check_SpringConstant_Cvz(ByVal i As Integer)
        Dim bearing As SpringConstant = Me.locPosition.Bearing.GetComponent(Of SpringConstant)()
        If Not bearing Is Nothing Then
            ' Cvz is read in kN/m/m and shown to the user in the current line-load unit.
            Me.ValidatingRange(bearing.Cvz(SpringStiffness.kN_m_m), Me.CurrentLineloadUnit, Me.IDList(i), "Cvz",
                      My.Resources.ValueOfVerticalSpring)
        End If
    End Sub

    ''' <summary>
    ''' 检查 下弹簧 Cm
    ''' </summary>
    ''' <param name="i"></param>
    ''' <remarks></remarks>
    Private Sub Check_SpringConstant_Cm(ByVal i As Integer)
        Dim bearing As SpringConstant = Me.locPosition.Bearing.GetComponent(Of SpringConstant)()
        If Not bearing Is Nothing Then
            ' Cm is read in kNm/rad/m and shown in the current line-moment unit.
            Me.ValidatingRange(bearing.Cm(TorsionalStiffness.kNm_rad_m), Me.CurrentLineMomentUnit, Me.IDList(i), "Cm",
                      My.Resources.ValueOfTorsionSpring)
        End If
    End Sub
    ''' <summary>
    ''' 检查 悬臂允许最大长度
    ''' </summary>
    ''' <param name="i"></param>
    ''' <remarks></remarks>
    Private Sub Check_maxLk(ByVal i As Integer)
        ' The check needs a Case2-typed slab, an hHitGeometry and an IHitDataBase service; if any
        ' is missing it returns without refreshing id 20260.
        Dim slab = Me.locPosition.Geometry.GetComponentObject(Of Case2SlabGeometrie)()
        Dim sh As hHitGeometry = Me.locPosition.Geometry.GetComponentObject(Of hHitGeometry)()
        If slab IsNot Nothing AndAlso sh IsNot Nothing Then
            Dim hdb As IHitDataBase = m_serviceContainer.GetService(Of IHitDataBase)()
            If (hdb IsNot Nothing) Then

                'cm
                Dim h As Integer = Math.Round(sh.h(Linear.cm), 0)

                Dim maxLk As Linear
                ' For HIT2 codes nomC goes to GetLk rounded to one decimal of a centimetre; for
                ' other codes it is rounded to a whole centimetre and passed as an Integer.
                If Me.locPosition.GeneralStatements.DesignCode.Contains("HIT2") Then
                    Dim nomC As Double = Math.Round(slab.nomC(Linear.cm), 1)
                    maxLk = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(hdb.GetLk(h, nomC), Linear.cm)
                Else
                    Dim nomC As Integer = Math.Round(slab.nomC(Linear.cm), 0)
                    maxLk = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(hdb.GetLk(h, nomC), Linear.cm)
                End If

                Dim msg As IValidatingMessage = Nothing

                Dim msgId = 20260

                ' Only the code "DIN 1045-1 HIT2" produces a message; for any other code msg stays
                ' Nothing when id 20260 is refreshed.
                Select Case Me.locPosition.GeneralStatements.DesignCode
                    Case "DIN 1045-1 HIT2"
                        ' Case3 to Case6 geometries always get the advisory warning, with no
                        ' length comparison.
                        If (TypeOf slab Is Case5SlabGeometrie _
                            Or TypeOf slab Is Case4SlabGeometrie _
                            Or TypeOf slab Is Case3SlabGeometrie _
                            Or TypeOf slab Is Case6SlabGeometrie) Then
                            msg = New ValidatingMessage(msgId.ToString(), Contract.Status.Warning, My.Resources.ConcerningTheMaximumCantileverLengthPleaseRegardToDIN)
                        Else
                            ' The cantilever length is L + 8 cm + ty, with each part rounded to
                            ' three decimals of a centimetre.
                            Dim suplenth As Double = Math.Round(slab.L(Linear.cm), 3)
                            Dim slytop As Double = Math.Round(slab.ty(Linear.cm), 3)
                            Dim slabLenth As Linear = MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Create(suplenth + 8 + slytop, Linear.cm)
                            ' With SP insulating width the allowance is 12 cm instead of 8. For
                            ' example, L = 150 cm and ty = 20 cm give 178 cm, or 182 cm with SP;
                            ' against a maxLk of 180 cm, only the SP variant errors.
                            If Me.locPosition.GeneralStatements.DesignCode.Contains("HIT2") And Me.locPosition.GeneralStatements.InsulatingWidth = EInsulatingWidth.SP Then
                                slabLenth.Value(Linear.cm) = suplenth + 12 + slytop
                            End If
                            ' The comparison uses SI values so units cannot skew it; a length
                            ' within the limit still gets the advisory warning.
                            If slabLenth.ValueSI > maxLk.ValueSI Then
                                msg = New ValidatingMessage(msgId.ToString(), Contract.Status.Error, String.Format(My.Resources.MaximumCantileverLength, slabLenth.Value(Me.CurrentSlabLinearUnit), maxLk.Value(Me.CurrentSlabLinearUnit), Me.CurrentSlabLinearUnit.Symbol))
                            Else
                                msg = New ValidatingMessage(msgId.ToString(), Contract.Status.Warning, My.Resources.ConcerningTheMaximumCantileverLengthPleaseRegardToDIN)
                            End If
                        End If
                End Select

                Me.RefreshMessageList(msg, msgId)

            End If
        End If

    End Sub

    ''' <summary>
    ''' 检查 螺钉顶部外圈加强板nh
    ''' </summary>
    ''' <param name="i"></param>
    ''' <remarks></remarks>
    Private Sub Check_SlabGeometrie_Nose_h(ByVal i As Integer)
        Dim slab As NoseGeometry = Me.locPosition.Geometry.GetComponent(Of NoseGeometry)()

        If Not slab Is Nothing Then

            Me.ValidatingRange(CInt(slab.nh(Linear.mm)), Me.CurrentMainLinearUnit, Me.IDList(i), "Nose_h",
                               My.Resources.ValueOfNoseHight)
        End If
    End Sub

    ''' <summary>
    ''' 检查 螺钉上端宽度（垂直）nt
    ''' </summary>
    ''' <param name="i"></param>
    ''' <remarks></remarks>
    Private Sub Check_SlabGeometrie_Nose_t(ByVal i As Integer)
        Dim slab As NoseGeometry = Me.locPosition.Geometry.GetComponent(Of NoseGeometry)()

        If Not slab Is Nothing Then

            Me.ValidatingRange(CInt(slab.nt(Linear.mm)), Me.CurrentMainLinearUnit, Me.IDList(i), "Nose_t",
                               My.Resources.ValueOfNoseWidthTop)
        End If
    End Sub

    ''' <summary>
    ''' 检查 螺钉下端宽度（水平）nb
    ''' </summary>
    ''' <param name="i"></param>
    ''' <remarks></remarks>
    Private Sub Check_SlabGeometrie_Nose_b(ByVal i As Integer)
        Dim slab As NoseGeometry = Me.locPosition.Geometry.GetComponent(Of NoseGeometry)()

        If Not slab Is Nothing Then

            Me.ValidatingRange(CInt(slab.nb(Linear.mm)), Me.CurrentMainLinearUnit, Me.IDList(i), "Nose_b",
                               My.Resources.ValueOfNoseWidthBottom)
        End If
    End Sub

    ''' <summary>
    ''' 检查 螺钉在X方向至少要有一块板是支承
    ''' </summary>
    ''' <param name="i"></param>
    ''' <remarks></remarks>
    Private Sub Check_Bearing_ManyPartsX(i As Integer)
        Dim bearing As HitBearingBase = Me.locPosition.Bearing.GetComponent(Of HitBearingBase)()

        ' Case1_1, Case1_2 and Case1_3 geometries are skipped entirely, as is a position without a
        ' bearing.
        If (bearing Is Nothing Or Me.locPosition.Geometry.GeometryCase.Equals("Case1_1") Or _
            Me.locPosition.Geometry.GeometryCase.Equals("Case1_2") Or _
            Me.locPosition.Geometry.GeometryCase.Equals("Case1_3")) Then
            Exit Sub
        End If
        If bearing.Piece = BearingPieceType.Multipiece Then
            Dim msgId = IDList(i)
            Dim msg As IValidatingMessage = Nothing
            Dim suppCount As Integer = 0
            ' Counts the X parts whose Support is anything but Unsupported. An empty part list
            ' counts zero and therefore fails.
            For nn As Integer = 0 To bearing.XBearingParts.Count - 1
                If bearing.XBearingParts(nn).Support <> SupportType.Unsupported Then
                    suppCount += 1
                End If
            Next
            If suppCount = 0 Then
                msg = New ValidatingMessage(msgId.ToString, GetStatus(Status.Failed), String.Format(My.Resources.ThereHasToBeAtLeastOnSupportInXDirection))
                msg.Token = New ValidatingMessageToken(Me.propertyName)
            End If
            Me.RefreshMessageList(msg, msgId)
        Else
            ' Bearings that are not multipiece clear this id.
            Me.RefreshMessageList(Nothing, IDList(i))
        End If
    End Sub

    ''' <summary>
    ''' 目的：检查 螺钉在Y方向至少要有一块板是支承
    ''' </summary>
    ''' <param name="i"></param>
    ''' <remarks></remarks>
    Private Sub Check_Bearing_ManyPartsY(i As Integer)
        ' Y parts exist only on HitBearingCase3, so a position without that component returns
        ' here.
        Dim bearing As HitBearingCase3 = Me.locPosition.Bearing.GetComponent(Of HitBearingCase3)()

        If bearing Is Nothing Then Exit Sub
        If bearing.Piece = BearingPieceType.Multipiece Then
            Dim msgId = IDList(i)
            Dim msg As IValidatingMessage = Nothing
            Dim suppCount As Integer = 0
            For nn As Integer = 0 To bearing.YBearingParts.Count - 1
                If bearing.YBearingParts(nn).Support <> SupportType.Unsupported Then
                    suppCount += 1
                End If
            Next
            If suppCount = 0 Then
                msg = New ValidatingMessage(msgId.ToString, GetStatus(Status.Failed), String.Format(My.Resources.ThereHasToBeAtLeastOnSupportInYDirection))
                msg.Token = New ValidatingMessageToken(Me.propertyName)
            End If
            Me.RefreshMessageList(msg, msgId)
        Else
            Me.RefreshMessageList(Nothing, IDList(i))
        End If
    End Sub

    ''' <summary>
    ''' 目的：检查 2种Iso Case的螺钉总长度必须要小于等于板的宽度（Case1除外）
    ''' </summary>
    ''' <param name="i"></param>
    ''' <remarks></remarks>
    Private Sub Check_BearingLength(i As Integer)

        Dim bearing As HitBearingBase = Me.locPosition.Bearing.GetComponent(Of HitBearingBase)()

        If bearing Is Nothing Then Exit Sub
        ' One-piece bearings clear both the X id and the Y id.
        If bearing.Piece = BearingPieceType.OnePiece Then

            Me.RefreshMessageList(Nothing, IDList(i))
            Me.RefreshMessageList(Nothing, IDList(i) + 1)

        Else

            'bearing可能超出slab了，此时考虑支座的位置就是按ManyParts来处理的
            Dim LengthXSum As Double = 0.0
            ' Each part contributes its offset x0 plus its length l, so the sum is the total
            ' extent the supports need along B.
            For k As Integer = 0 To bearing.XBearingParts.Count - 1
                LengthXSum += bearing.XBearingParts(k).x0(Linear.mm)
                LengthXSum += bearing.XBearingParts(k).l(Linear.mm)
            Next

            Dim slab As Case2SlabGeometrie = Me.locPosition.Geometry.GetComponent(Of Case2SlabGeometrie)()

            If Not slab Is Nothing Then
                Dim msgId = IDList(i)
                Dim msg As IValidatingMessage = Nothing
                Dim slabWidth As Double = slab.B(Linear.mm)
                ' Only an exact Case5 geometry deducts its cantilever Lkx plus 80 mm from the
                ' usable width.
                If slab.GetType Is GetType(Case5SlabGeometrie) Then
                    slabWidth -= CType(slab, Case5SlabGeometrie).Lkx(Linear.mm) + 80
                End If
                ' A 1 mm tolerance applies. For example, B = 2000 mm with Lkx = 500 mm leaves 1420
                ' mm; parts (x0 100, l 600) and (x0 50, l 700) sum to 1450 mm, which exceeds 1421
                ' and fails.
                If LengthXSum > slabWidth + 1.0 Then
                    msg = New ValidatingMessage(msgId.ToString(), GetStatus(Status.Failed), String.Format(My.Resources.TheTotalLengthOfSupportsB))
                    msg.Token = New ValidatingMessageToken(Me.propertyName)
                End If
                Me.RefreshMessageList(msg, msgId)

                'Y Direction
                Dim bearing3 As HitBearingCase3 = Me.locPosition.Bearing.GetComponent(Of HitBearingCase3)()
                If Not bearing3 Is Nothing Then
                    LengthXSum = 0
                    For l = 0 To bearing3.YBearingParts.Count - 1
                        LengthXSum += bearing3.YBearingParts(l).x0(Linear.mm)
                        LengthXSum += bearing3.YBearingParts(l).l(Linear.mm)
                    Next

                    msgId = IDList(i) + 1
                    msg = Nothing

                    Dim slabLength As Double = slab.L(Linear.mm)
                    ' For Case5 geometry, Lky + 80 mm is deducted from L, matching the X rule.
                    If slab.GetType Is GetType(Case5SlabGeometrie) Then
                        slabLength -= CType(slab, Case5SlabGeometrie).Lky(Linear.mm) + 80
                    End If

                    If LengthXSum > slabLength + 1.0 Then
                        msg = New ValidatingMessage(msgId.ToString(), GetStatus(Status.Failed), String.Format(My.Resources.TheTotalLengthOfSupportsL))

                        msg.Token = New ValidatingMessageToken(Me.propertyName)
                    End If
                    Me.RefreshMessageList(msg, msgId)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' This check always reports under the fixed id 20323, and its parameter does not pick the id.
    ''' </summary>
    <Obsolete()>
    Private Sub Check_BearingLength_Case3(i As Integer)
        Dim bearing As HitBearingCase3 = Me.locPosition.Bearing.GetComponent(Of HitBearingCase3)()
        Dim bps As BearingPartList = Nothing

        ' A missing or one-piece bearing leaves bps Nothing, so no indices are collected and id
        ' 20323 is refreshed with Nothing.
        If bearing Is Nothing OrElse bearing.Piece = BearingPieceType.OnePiece Then
            bps = Nothing
        Else
            bps = bearing.YBearingParts
        End If

        Dim i_msgId As Integer = 20323
        Dim msg As ValidatingMessage = Nothing
        Dim listOfNoround_l_1 As New List(Of Integer)
        Dim result As Boolean = True
        Dim s As IDesignCodeService = m_serviceContainer.GetService(Of IDesignCodeService)()


        If Not bps Is Nothing Then
            'case3世界标准 和case1 iso相同验证
            If Me.locPosition.Geometry.GeometryCase = "Case3" AndAlso Me.locPosition.GeneralStatements.UsableElements.Case3HIT1Preselection = ECase3HIT1Preselection.ISO Then
                ' Applies only to Case3 geometry with ISO preselection. It collects the 1-based
                ' numbers of Y parts whose length, rounded to whole mm, is not a multiple of 500:
                ' 1000 mm passes and 1250 mm is flagged.
                For i2 As Integer = 0 To bps.Count - 1
                    If Math.Round(bps(i2).l(Linear.mm)) Mod 500 <> 0 Then
                        listOfNoround_l_1.Add(i2 + 1)
                    End If
                Next
            End If
        End If
        If listOfNoround_l_1.Count > 0 Then
            ' The message states the 50 cm step converted into the slab unit, then lists the
            ' flagged part numbers.
            msg = New ValidatingMessage(i_msgId.ToString, GetStatus(Status.Failed), String.Format(My.Resources.TheLengthsOfTheFollowingBearingsMustBeAMul, "y", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(50, Linear.cm, Me.CurrentSlabLinearUnit).ToString(Me.locAppMeasureUnit.Format(Me.CurrentSlabLinearUnit)), Me.CurrentSlabLinearUnit.Symbol))
            For Each item As Integer In listOfNoround_l_1
                ' A comma goes before each number unless the trimmed text still ends with a colon.
                ' If the resource text ends in ": ", parts 2 and 4 give ": 2, 4".
                If Not msg.Text.Trim.EndsWith(":") Then
                    msg.Text &= ", "
                End If
                msg.Text &= item.ToString
            Next
        End If
        Me.RefreshMessageList(msg, i_msgId)
    End Sub

    ''' <summary>
    ''' 检查 2种Iso Case的螺钉最小长度
    ''' </summary>
    ''' <param name="i"></param>
    ''' <remarks></remarks>
    Private Sub Check_Bearing_MinLength(i As Integer)

        Dim bearing As HitBearingBase = Me.locPosition.Bearing.GetComponent(Of HitBearingBase)()

        If bearing Is Nothing Then Exit Sub
        If bearing.Piece = BearingPieceType.OnePiece Then

            Me.RefreshMessageList(Nothing, IDList(i))
            Me.RefreshMessageList(Nothing, IDList(i) + 1)

        Else

            Dim minValue As Double
            Dim maxValue As Double

            ' The minimum bearing length comes from the configured "BearingLength" range for the
            ' current code and case names.
            ValidatingValues.GetRange(Of Double)("BearingLength", Me.CodeName, Me.CaseName, minValue, maxValue)

            Dim msgId = IDList(i)
            Dim msg As IValidatingMessage = Nothing

            'X Direction
            For k As Integer = 0 To bearing.XBearingParts.Count - 1
                ' Each X part shorter than minValue by more than 0.001 mm replaces msg, so the
                ' surviving token carries the 0-based index of the last short part. For example,
                ' with a minimum of 500 mm and lengths 600, 450 and 480, the token index is 2.
                If bearing.XBearingParts(k).l(Linear.mm) < minValue - 0.001 Then
                    msg = New ValidatingMessage(msgId.ToString(), GetStatus(Status.Failed),
                        String.Format("{0} {1} {2}.",
                                              My.Resources.TheLengthOfTheSupportMustBeGreaterOrEqual,
                                              MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(minValue, Linear.mm, Me.CurrentSlabLinearUnit),
                                              Me.CurrentSlabLinearUnit.Symbol))
                    msg.Token = New ValidatingMessageIndexToken(Me.propertyName, k)
                    ' Inside the loop the id is refreshed with Nothing at each short part, and the
                    ' final message is refreshed once after the loop.
                    Me.RefreshMessageList(Nothing, msgId)
                End If
            Next
            Me.RefreshMessageList(msg, msgId)

            'Y Direction
            Dim bearing3 As HitBearingCase3 = Me.locPosition.Bearing.GetComponent(Of HitBearingCase3)()

            ' Y parts are checked under IDList(i)+1 only when the bearing is HitBearingCase3.
            If Not bearing3 Is Nothing Then

                msgId = IDList(i) + 1
                msg = Nothing

                For l = 0 To bearing3.YBearingParts.Count - 1
                    If bearing3.YBearingParts(l).l(Linear.mm) < minValue - 0.001 Then
                        msg = New ValidatingMessage(msgId.ToString(), GetStatus(Status.Failed),
                        String.Format("{0} {1} {2}.",
                                              My.Resources.TheLengthOfTheSupportMustBeGreaterOrEqual,
                                              MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(minValue, Linear.mm, Me.CurrentSlabLinearUnit),
                                              Me.CurrentSlabLinearUnit.Symbol))
                        msg.Token = New ValidatingMessageIndexToken(Me.propertyName, l)
                        Me.RefreshMessageList(Nothing, msgId)
                    End If
                Next
                Me.RefreshMessageList(msg, msgId)

            End If
        End If

    End Sub

    Private Sub Check_Bearing_Conflict(i As Integer)
        ' The conflict check runs only for Case3 slab geometry.
        Dim slab As Case3SlabGeometrie = Me.locPosition.Geometry.GetComponent(Of Case3SlabGeometrie)()

        If Not slab Is Nothing Then

            Dim bearing3 As HitBearingCase3 = Me.locPosition.Bearing.GetComponent(Of HitBearingCase3)()
            ' At least one Y part is required so that YBearingParts(0) can be read.
            If bearing3 IsNot Nothing _
                AndAlso bearing3.YBearingParts.Count <> 0 Then

                Dim i_msgId = IDList(i)
                Dim i_Msg As IValidatingMessage = Nothing

                ' For multipiece bearings the first Y support must not start inside the cantilever
                ' Lk. With Lk = 300 mm, x0 = 250 fails; x0 = 300 passes because 299.999 is not
                ' greater than 300.
                If bearing3.Piece = BearingPieceType.Multipiece _
                        AndAlso slab.Lk(Linear.mm) - 0.001 > bearing3.YBearingParts(0).x0(Linear.mm) Then
                    i_Msg = New ValidatingMessage(i_msgId.ToString(), GetStatus(Status.Failed), String.Format(My.Resources.ASupportIsWithinTheSlabCantilever))

                    i_Msg.Token = New ValidatingMessageToken(Me.propertyName)
                End If
                Me.RefreshMessageList(i_Msg, i_msgId)

            End If
        End If

    End Sub

    Private Sub Check_Bearing_NotchStart(i As Integer)
        Dim slab As hHitGeometry = Me.locPosition.Geometry.GetComponent(Of hHitGeometry)()
        Dim bearing As HitBearingBase = Me.locPosition.Bearing.GetComponent(Of HitBearingBase)()
        Dim i_msgId = IDList(i)
        Dim i_Msg As ValidatingMessage = Nothing
        ' Without a bearing, i_Msg stays Nothing and the id is cleared by the refresh at the end.
        If bearing IsNot Nothing Then
            Dim maxNotchStart1 As Double = 0
            Dim maxNotchStart2 As Double = 0
            If slab IsNot Nothing Then
                ' The first limit is 1.5 times the slab height in the main unit, and it stays 0
                ' without an hHitGeometry.
                maxNotchStart1 = slab.h(Me.locAppMeasureUnit.MainLinearUnit) * 1.5
            End If
            ' The second limit is B / 8 for case2 to case6, matched case-insensitively; any other
            ' case leaves it at 0.
            Select Case Me.locPosition.Geometry.GeometryCase.ToLower
                Case "case2"
                    maxNotchStart2 = Me.locPosition.Geometry.GetComponentObject(Of Case2SlabGeometrie)().B(Me.locAppMeasureUnit.MainLinearUnit) * 0.125
                Case "case3"
                    ' Each case-specific component is read through Case2SlabGeometrie so that B
                    ' comes from the same member.
                    maxNotchStart2 = DirectCast(Me.locPosition.Geometry.GetComponent(Of Case3SlabGeometrie)(), Case2SlabGeometrie).B(Me.locAppMeasureUnit.MainLinearUnit) * 0.125
                Case "case4"
                    maxNotchStart2 = DirectCast(Me.locPosition.Geometry.GetComponent(Of Case4SlabGeometrie)(), Case2SlabGeometrie).B(Me.locAppMeasureUnit.MainLinearUnit) * 0.125
                Case "case5"
                    maxNotchStart2 = DirectCast(Me.locPosition.Geometry.GetComponent(Of Case5SlabGeometrie)(), Case2SlabGeometrie).B(Me.locAppMeasureUnit.MainLinearUnit) * 0.125
                Case "case6"
                    maxNotchStart2 = DirectCast(Me.locPosition.Geometry.GetComponent(Of Case6SlabGeometrie)(), Case2SlabGeometrie).B(Me.locAppMeasureUnit.MainLinearUnit) * 0.125
            End Select
            '配板是Only one part具有ManyParts的特征，所以要和ManyParts检查相同
            If bearing.Piece = BearingPieceType.OnePiece Then
                ' Only one-piece bearings are checked, against the smaller of the two limits. For
                ' example, h = 200 mm gives 300 and B = 2000 mm gives 250, so the limit is 250: a
                ' notch start of 260 fails the maximum, −5 fails the minimum, and 0 to 250 passes.
                Dim bvalue As Double = bearing.NotchStart(Me.locAppMeasureUnit.MainLinearUnit)
                If bvalue > Math.Min(maxNotchStart1, maxNotchStart2) Then
                    i_Msg = New ValidatingMessage(i_msgId.ToString(), GetStatus(Status.Failed), String.Format(My.Resources.BEARING_NOTCHSTART_MAXIMUM_FORMAT, Math.Min(maxNotchStart1, maxNotchStart2), Me.locAppMeasureUnit.MainLinearUnit.Symbol))
                ElseIf bvalue < 0 Then
                    i_Msg = New ValidatingMessage(i_msgId.ToString(), GetStatus(Status.Failed), String.Format(My.Resources.BEARING_NOTCHSTART_MINIMUM))
                End If
            End If
        End If
        ' The id is refreshed on every path, so multipiece bearings and positions without a
        ' bearing end with Nothing here.
        Me.RefreshMessageList(i_Msg, i_msgId)
    End Sub

End Class
