' Validates merged bearing groups along a span against distance limits, and supplies helpers that
' derived validators share. merge folds a BearingPartList into MergedBearingPart groups, maps each
' group to its source indices and sets each group's right-hand distance. Check_HIT2_MergedBearing
' then tests a group's left and right end distances, with limits that depend on whether it is the
' first, a middle or the last group. Check_HIT2_MergedBearing_NL tests only the group length.
' Every failed check records its limit in the part's Errors and adds the group's indices to a
' shared result list through AddAll.
Imports FentaVan.Extensions
Imports HIT.Contract
Imports SellaVia.Measurement
Imports HIT.Project

Public MustInherit Class AbstractBearingValidationCore
    ''' <summary>
    ''' Tolerance in millimetres added to each upper limit, so a distance equal to the limit up to
    ''' floating-point noise is not flagged.
    ''' </summary>
    Protected Const EPS As Double = 0.001 '误差 小数点后 3 位

    ''' <summary>
    ''' Queried by GetStatus on each call for an optional IPlusService.
    ''' </summary>
    Protected ReadOnly m_serviceContainer As IServiceProvider
    Public Sub New(ByVal serviceContainer As IServiceProvider)
        Me.m_serviceContainer = serviceContainer.ThrowIfNull("serviceContainer")
    End Sub

    ''' <summary>
    ''' All lengths are read and all limits written in millimetres, so EPS, the 120 and 240
    ''' constants and the floor are millimetre values.
    ''' </summary>
    Protected Shared ReadOnly LINEAR_UNIT As MeasurementUnit(Of Linear) = Linear.mm
    ''' <summary>
    ''' Floor of 30 cm (300 mm) applied with Math.Max to every limit in Check_HIT2_MergedBearing, so
    ''' no limit drops below 300 mm however small L, h or the span is.
    ''' </summary>
    Private Shared ReadOnly m_spacingCaption As Linear = Linear.Create(30.0, Linear.cm)

    ''' <summary>
    ''' Each side is checked against three limits: a span-based one (the Adv flags), one from the
    ''' pad length L scaled by factorLength, and one from h scaled by factorHeight. End groups use
    ''' half the length and height limits and a smaller span cap, while middle groups also bound by
    ''' the neighbouring group's length. Every flag is assigned True or False, so results from an
    ''' earlier run are overwritten.
    ''' </summary>
    Protected Sub Check_HIT2_MergedBearing(ByVal part As MergedBearingPart,
                                             ByVal factorLength As Double,
                                             ByVal factorHeight As Double,
                                             ByVal h As Double,
                                             ByVal range As Double, '最近的上一跨度距离
                                             ByVal previouseBearingLength As Double, '上一个相邻的支座长度
                                             ByVal nextBearingLength As Double, '下一个相邻的支座长度
                                             ByVal isFirst As Boolean,
                                             ByVal isLast As Boolean,
                                             ByVal IDs As List(Of Integer),
                                             ByVal list As List(Of Integer)
                                             )
        Dim L As Double = part.L.Value(LINEAR_UNIT)           '支承垫石长度 a
        Dim AL As Double = part.Al.Value(LINEAR_UNIT)         '左梁端距离 AL
        Dim AR As Double = part.Ar.Value(LINEAR_UNIT)         '右梁端距离 AR

        If (isFirst) Then  '第一个支座
            ' The end-group span limit is min(0.5*L, max(range/8, 120)), because the nested Min
            ' reduces to a plain minimum. Example: L=800 and range=2000 give min(400,
            ' 250)=250.001, which the floor raises to 300. AL=350 then sets IsAdvLeftError with
            ' AdvLeftErrorMax=300.
            Dim leftMax As Double = 0.5 * L
            Dim leftMax2 As Double = Math.Max(0.125 * range, 120)
            Dim maxLeft As Double = Math.Min(leftMax, Math.Min(leftMax, leftMax2)) + EPS
            maxLeft = Math.Max(maxLeft, m_spacingCaption.Value(LINEAR_UNIT))

            Dim error1 As Boolean = AL > maxLeft
            part.Errors.IsAdvLeftError = error1
            If (error1) Then
                part.Errors.AdvLeftErrorMax.Value(LINEAR_UNIT) = maxLeft
                AddAll(list, IDs)
            End If

            ' End groups allow half the length-based distance; e.g. factorLength=1.5 and L=800
            ' give 600.001.
            maxLeft = 0.5 * factorLength * L + EPS
            maxLeft = Math.Max(maxLeft, m_spacingCaption.Value(LINEAR_UNIT))

            error1 = AL > maxLeft
            part.Errors.IsLeftError = error1
            If (error1) Then
                part.Errors.LeftErrorMax.Value(LINEAR_UNIT) = maxLeft
                AddAll(list, IDs)
            End If

            maxLeft = 0.5 * factorHeight * h + EPS
            maxLeft = Math.Max(maxLeft, m_spacingCaption.Value(LINEAR_UNIT))

            error1 = AL > maxLeft
            part.Errors.IsHeightLeftError = error1
            If (error1) Then
                part.Errors.HeightLeftErrorMax.Value(LINEAR_UNIT) = maxLeft
                AddAll(list, IDs)
            End If
        Else                                '中间的支座
            ' For a middle group the span limit is min(L, previous group length, max(range/4,
            ' 240)). Example: L=800, a previous length of 600 and range=2000 give min(600,
            ' 500)=500.001.
            Dim minLeft As Double = 1.0 * Math.Min(L, previouseBearingLength)
            Dim minLeft2 As Double = Math.Max(0.25 * range, 240)

            Dim maxLeft As Double = Math.Min(minLeft, Math.Min(minLeft, minLeft2)) + EPS
            maxLeft = Math.Max(maxLeft, m_spacingCaption.Value(LINEAR_UNIT))

            Dim error1 As Boolean = AL > maxLeft
            part.Errors.IsAdvLeftError = error1
            If (error1) Then
                part.Errors.AdvLeftErrorMax.Value(LINEAR_UNIT) = maxLeft
                AddAll(list, IDs)
            End If

            ' Not halved, unlike the first-group case.
            maxLeft = factorLength * L + EPS
            maxLeft = Math.Max(maxLeft, m_spacingCaption.Value(LINEAR_UNIT))

            error1 = AL > maxLeft
            part.Errors.IsLeftError = error1
            If (error1) Then
                part.Errors.LeftErrorMax.Value(LINEAR_UNIT) = maxLeft
                AddAll(list, IDs)
            End If

            maxLeft = factorHeight * h + EPS
            maxLeft = Math.Max(maxLeft, m_spacingCaption.Value(LINEAR_UNIT))

            error1 = AL > maxLeft
            part.Errors.IsHeightLeftError = error1
            If (error1) Then
                part.Errors.HeightLeftErrorMax.Value(LINEAR_UNIT) = maxLeft
                AddAll(list, IDs)
            End If
        End If

        ' The right side mirrors the left with AR, and the last group takes the halved end-group
        ' limits. Results go to the Right, AdvRight and HeightRight fields even though the local
        ' is still named maxLeft.
        If (isLast) Then '最后一个支座
            Dim leftMax As Double = 0.5 * L
            Dim leftMax2 As Double = Math.Max(0.125 * range, 120)
            Dim maxLeft As Double = Math.Min(leftMax, Math.Min(leftMax, leftMax2)) + EPS
            maxLeft = Math.Max(maxLeft, m_spacingCaption.Value(LINEAR_UNIT))

            Dim error1 As Boolean = AR > maxLeft
            part.Errors.IsAdvRightError = error1
            If (error1) Then
                part.Errors.AdvRightErrorMax.Value(LINEAR_UNIT) = maxLeft
                AddAll(list, IDs)
            End If

            maxLeft = 0.5 * factorLength * L + EPS
            maxLeft = Math.Max(maxLeft, m_spacingCaption.Value(LINEAR_UNIT))

            error1 = AR > maxLeft
            part.Errors.IsRightError = error1
            If (error1) Then
                part.Errors.RightErrorMax.Value(LINEAR_UNIT) = maxLeft
                AddAll(list, IDs)
            End If

            maxLeft = 0.5 * factorHeight * h + EPS
            maxLeft = Math.Max(maxLeft, m_spacingCaption.Value(LINEAR_UNIT))

            error1 = AR > maxLeft
            part.Errors.IsHeightRightError = error1
            If (error1) Then
                part.Errors.HeightRightErrorMax.Value(LINEAR_UNIT) = maxLeft
                AddAll(list, IDs)
            End If
        Else '中间的支座
            ' Uses the next bearing's length, and max(range/4, 240) as on the left.
            Dim minLeft As Double = 1.0 * Math.Min(L, nextBearingLength)
            Dim minLeft2 As Double = Math.Max(0.25 * range, 240)
            Dim maxLeft As Double = Math.Min(minLeft, Math.Min(minLeft, minLeft2)) + EPS
            maxLeft = Math.Max(maxLeft, m_spacingCaption.Value(LINEAR_UNIT))

            Dim error1 As Boolean = AR > maxLeft
            part.Errors.IsAdvRightError = error1
            If (error1) Then
                part.Errors.AdvRightErrorMax.Value(LINEAR_UNIT) = maxLeft
                AddAll(list, IDs)
            End If

            maxLeft = factorLength * L + EPS
            maxLeft = Math.Max(maxLeft, m_spacingCaption.Value(LINEAR_UNIT))

            error1 = AR > maxLeft
            part.Errors.IsRightError = error1
            If (error1) Then
                part.Errors.RightErrorMax.Value(LINEAR_UNIT) = maxLeft
                AddAll(list, IDs)
            End If

            maxLeft = factorHeight * h + EPS
            maxLeft = Math.Max(maxLeft, m_spacingCaption.Value(LINEAR_UNIT))
            error1 = AR > maxLeft
            part.Errors.IsHeightRightError = error1
            If (error1) Then
                part.Errors.HeightRightErrorMax.Value(LINEAR_UNIT) = maxLeft
                AddAll(list, IDs)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Flags the group when its pad length L is under 1 m, i.e. below 1000 mm after conversion.
    ''' LengthErrorMin then holds 1000 and IDs are added to list, and the flag is reset to False
    ''' when the length passes.
    ''' </summary>
    Protected Sub Check_HIT2_MergedBearing_NL(ByVal part As MergedBearingPart,
                                             ByVal factorLength As Double,
                                             ByVal factorHeight As Double,
                                             ByVal h As Double,
                                             ByVal range As Double,
                                             ByVal nextBearingLength As Double,
                                             ByVal isFirst As Boolean,
                                             ByVal isLast As Boolean,
                                             ByVal IDs As List(Of Integer),
                                             ByVal list As List(Of Integer))
        Dim L As Double = part.L.Value(LINEAR_UNIT)           '支承垫石长度 a
        Dim AL As Double = part.Al.Value(LINEAR_UNIT)         '左梁端距离 AL
        Dim AR As Double = part.Ar.Value(LINEAR_UNIT)         '右梁端距离 AR
        Dim deltaRange_half_Up As Double = range / 2
        Dim eps = Linear.Convert(0.1, Linear.m, LINEAR_UNIT)
        Dim epsL = Linear.Convert(1.0, Linear.m, LINEAR_UNIT)

        part.Errors.IsLengthError = L < epsL
        If part.Errors.IsLengthError Then
            part.Errors.LengthErrorMin.Value(LINEAR_UNIT) = epsL
            AddAll(list, IDs)
        End If
    End Sub

    ''' <summary>
    ''' A part with non-zero x0 starts a new group, while x0 = 0 attaches it to the preceding group,
    ''' so x0 acts as the gap after the previous part. The result maps each group to the list
    ''' indices of its parts.
    ''' </summary>
    Protected Function merge(ByVal list As BearingPartList, ByVal l As Double) As Dictionary(Of MergedBearingPart, List(Of Integer))
        Dim bearingParts As New Dictionary(Of MergedBearingPart, List(Of Integer)) '存储临时的支承节点
        Dim upBearingPart As MergedBearingPart = Nothing
        ' Starts at the span l and loses x0 + l of every part, leaving the distance after the last
        ' part. Example: l=10000 with parts (x0 500, l 300), (0, 200), (1000, 400) gives groups
        ' {0,1} with Ar=1000 and {2} with Ar=10000-800-200-1400=7600.
        Dim deltaRange = l
        For index = 0 To list.Count - 1
            Dim bearingPart = list(index)
            Dim downBearingPart As MergedBearingPart = Nothing
            ' The first part always opens a group, even at x0 = 0, since there is nothing to join
            ' yet.
            If bearingPart.x0(Linear.mm) <> 0 OrElse bearingParts.Keys.Count = 0 Then
                downBearingPart = New MergedBearingPart
                downBearingPart.Add(bearingPart)
                bearingParts.Add(downBearingPart, New List(Of Integer))
                If upBearingPart IsNot Nothing Then
                    ' The gap before the new group becomes the previous group's right-hand
                    ' distance.
                    upBearingPart.Ar.Value(LINEAR_UNIT) = bearingPart.x0(LINEAR_UNIT)
                End If
            Else
                downBearingPart = upBearingPart
                upBearingPart.Add(bearingPart)
            End If

            If downBearingPart IsNot Nothing Then
                bearingParts(downBearingPart).Add(index)
                deltaRange -= bearingPart.x0(LINEAR_UNIT) + bearingPart.l(LINEAR_UNIT)
            End If

            upBearingPart = downBearingPart
        Next
        ' Needs a non-empty list; with no parts upBearingPart is still Nothing here.
        upBearingPart.Ar.Value(LINEAR_UNIT) = deltaRange
        Return bearingParts
    End Function

    ''' <summary>
    ''' Appends each value not already present and keeps first-seen order, so a group failing
    ''' several checks is listed once.
    ''' </summary>
    Protected Sub AddAll(ByVal list As List(Of Integer), ByVal values As IEnumerable(Of Integer))
        For Each value In values
            If Not list.Contains(value) Then
                list.Add(value)
            End If
        Next
    End Sub

    ''' <summary>
    ''' An IPlusService that is registered, enabled and set to IsErrorAsWarning turns Error into
    ''' Warning. Every other status, or a missing service, is returned unchanged.
    ''' </summary>
    Protected Function GetStatus(ByVal intentionalStatus As Status) As Status
        Dim returnStatus As Status

        Dim service As IPlusService = m_serviceContainer.GetService(Of IPlusService)()
        If intentionalStatus = Status.Error AndAlso
            service IsNot Nothing AndAlso
            service.Enabled AndAlso service.IsErrorAsWarning Then
            returnStatus = Status.Warning
        Else
            returnStatus = intentionalStatus
        End If

        Return returnStatus
    End Function

End Class
