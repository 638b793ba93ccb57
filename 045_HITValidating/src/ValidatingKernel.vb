' Validates the height offsets of the bearing at the current position and keeps one validating
' message per fixed code. Each check reads a bearing component, tests offset widths in millimetres
' or the support type, and builds a message only on failure. Every path that reaches
' RefreshMessageList passes the code, with Nothing when nothing was raised. Codes 90000–90007 are
' errors for the width limits, and 120000–120005 are warnings for SK elements and unsupported
' offsets. The one-piece checks read the HeightOffsetParallelTo settings, while the multipiece
' checks walk the X or Y bearing parts and list the failing part numbers in one message.
Imports FentaVan.Extensions
Imports SellaVia.Common
Imports SellaVia.Data
Imports SellaVia.ExtensionMethods
Imports SellaVia.Measurement
Imports SellaVia.Services
Imports HIT.Contract
Imports HIT.Project
Imports SellaVia.Log
Imports FentaVan.Interaction
Imports FentaVan.Project
Imports SellaVia.ViewGraphic
Imports HIT.Common

Partial Friend Class ValidatingKernel
    Inherits ValidatingKernelBase

    ''' <summary>
    ''' Point-within-slab validator, built in the constructor from the same service container as
    ''' this kernel.
    ''' </summary>
    Private PointWithinSlab As ValidatingPointWithinSlab

    ''' <summary>
    ''' Hands the container to the base kernel first, then creates the point-within-slab helper with
    ''' that same container.
    ''' </summary>
    Public Sub New(serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
        PointWithinSlab = New ValidatingPointWithinSlab(serviceContainer)
    End Sub

    ''' <summary>
    ''' Raises error 90000 when a one-piece bearing with an X height offset has a width of 174.9999
    ''' mm or less. A multipiece bearing reaches RefreshMessageList with Nothing, so this check
    ''' leaves part widths to the part checks.
    ''' </summary>
    Protected Sub Check_HeightOffsetMinWidth(i As Integer)
        'No. 6
        Dim width As Double = 0.0
        ' GetComponent can return Nothing when the bearing has no such component, and then the
        ' check does nothing at all.
        Dim htb As HitBearingBase = locPosition.Bearing.GetComponent(Of HitBearingBase)()
        If htb IsNot Nothing Then
            ' With no X offset, RefreshMessageList is not called, so any earlier 90000 message is
            ' left as it is.
            If Not htb.HeightOffsetParallelToX.OffsetType.Equals(HeightOffsetType.DontHeightOffset) Then
                Dim index As Integer = 90000
                Dim msg As IValidatingMessage = Nothing
                If (htb.Piece.Equals(BearingPieceType.OnePiece)) Then
                    width = htb.HeightOffsetParallelToX.Width(Linear.mm)
                    ' The width is passed to the base range check, keyed by the i-th entry of
                    ' IDList, before the fixed threshold below is applied.
                    Me.ValidatingRange(Of Double)(width, CurrentMainLinearUnit, IDList(i), "bx", My.Resources.HeightOffsetWidth)
                    ' The limit sits just under 175 to absorb rounding. For example, 174.99 fails,
                    ' while 175.0 passes.
                    If width <= 174.9999 Then
                        msg = New ValidatingMessage(index.ToString(), GetStatus(Status.Error), String.Format(My.Resources.TheThicknessbxOfTheHeightOffsetAndWallRespectivelyMustBe175mmAtLeast))
                        msg.Token = New ValidatingMessageToken(Me.propertyName)
                    End If
                End If
                ' Called for both one-piece and multipiece bearings, with Nothing when the width
                ' passed or the bearing is multipiece.
                RefreshMessageList(msg, index)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Error 90004 for a one-piece bearing whose X height offset width reaches the upper limit,
    ''' following the same flow as the minimum check.
    ''' </summary>
    Protected Sub Check_HeightOffsetMaxWidth(i As Integer)
        'NO.9
        Dim width As Double = 0.0
        Dim htb As HitBearingBase = locPosition.Bearing.GetComponent(Of HitBearingBase)()
        If htb IsNot Nothing Then
            If Not htb.HeightOffsetParallelToX.OffsetType.Equals(HeightOffsetType.DontHeightOffset) Then
                Dim index As Integer = 90004
                Dim msg As IValidatingMessage = Nothing
                If (htb.Piece.Equals(BearingPieceType.OnePiece)) Then
                    width = htb.HeightOffsetParallelToX.Width(Linear.mm)
                    Me.ValidatingRange(Of Double)(width, CurrentMainLinearUnit, IDList(i), "bx", My.Resources.HeightOffsetWidth)
                    ' The comparison is inclusive here, so 507.9 mm passes and 508.0 mm fails.
                    If width >= 507.9999 Then
                        msg = New ValidatingMessage(index.ToString(), GetStatus(Status.Error), String.Format(My.Resources.ForDesignReasonsDimensionbxIsLimitedTo500mm))
                        msg.Token = New ValidatingMessageToken(Me.propertyName)
                    End If
                End If
                ' Only reached when an X offset exists, as in the minimum check.
                RefreshMessageList(msg, index)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same upper-limit test as code 90004, but on the Y offset. It needs the HitBearingCase3
    ''' component, because that component carries the Y settings.
    ''' </summary>
    Protected Sub Check_HeightOffsetYMaxWidth(i As Integer)
        'NO.12
        Dim width As Double = 0.0
        Dim htb As HitBearingCase3 = locPosition.Bearing.GetComponent(Of HitBearingCase3)()
        If htb IsNot Nothing Then
            If Not htb.HeightOffsetParallelToY.OffsetType.Equals(HeightOffsetType.DontHeightOffset) Then
                Dim index As Integer = 90005
                Dim msg As IValidatingMessage = Nothing
                If (htb.Piece.Equals(BearingPieceType.OnePiece)) Then
                    width = htb.HeightOffsetParallelToY.Width(Linear.mm)
                    Me.ValidatingRange(Of Double)(width, CurrentMainLinearUnit, IDList(i), "bx", My.Resources.HeightOffsetWidth)
                    ' For example, a Y width of 510 mm gives an error, while 400 mm passes.
                    If width >= 507.9999 Then
                        msg = New ValidatingMessage(index.ToString(), GetStatus(Status.Error), String.Format(My.Resources.ForDesignReasonsDimensionbxIsLimitedTo500mm))
                        msg.Token = New ValidatingMessageToken(Me.propertyName)
                    End If
                End If
                RefreshMessageList(msg, index)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Y counterpart of the 175 mm minimum, giving error 90001. It uses its own message resource
    ''' instead of the X one.
    ''' </summary>
    Protected Sub Check_HeightOffsetYMinWidth(i As Integer)
        'No.11
        Dim width As Double = 0.0
        Dim htb As HitBearingCase3 = locPosition.Bearing.GetComponent(Of HitBearingCase3)()
        If htb IsNot Nothing Then
            ' The code and message are set up before the offset test, but the refresh below still
            ' happens only when a Y offset exists.
            Dim index As Integer = 90001
            Dim msg As IValidatingMessage = Nothing
            If Not htb.HeightOffsetParallelToY.OffsetType.Equals(HeightOffsetType.DontHeightOffset) Then
                If (htb.Piece.Equals(BearingPieceType.OnePiece)) Then
                    width = htb.HeightOffsetParallelToY.Width(Linear.mm)
                    Me.ValidatingRange(Of Double)(width, CurrentMainLinearUnit, IDList(i), "bx", My.Resources.HeightOffsetWidth)
                    If width <= 174.9999 Then
                        msg = New ValidatingMessage(index.ToString(), GetStatus(Status.Error), String.Format(My.Resources.HeightOffsetWidthGreaterThan175))
                        msg.Token = New ValidatingMessageToken(Me.propertyName)
                    End If
                End If
                ' Nothing is passed when the width passed or the bearing is multipiece.
                RefreshMessageList(msg, index)
            End If
        End If
    End Sub

    ''' <summary>
    ''' For multipiece bearings, collects the 1-based numbers of the X bearing parts whose height
    ''' offset width is 174.9999 mm or less. All of them are reported in a single error 90002.
    ''' </summary>
    Protected Sub Check_HeightOffsetBearingPartMinWidth(i As Integer)
        'No. 7 - X方向
        Dim width As Double = 0.0
        Dim htb As HitBearingBase = locPosition.Bearing.GetComponent(Of HitBearingBase)()
        If htb IsNot Nothing Then
            ' Holds the part numbers, despite its name. It stays empty for one-piece bearings, so
            ' those always refresh 90002 with Nothing.
            Dim istrings As New List(Of Integer)()
            If (htb.Piece.Equals(BearingPieceType.Multipiece)) Then
                For Each bp As BearingPart In htb.XBearingParts
                    If Not bp.HeightOffsetType.Equals(HeightOffsetType.DontHeightOffset) Then
                        width = bp.HeightOffsetWidth(Linear.mm)
                        Me.ValidatingRange(Of Double)(width, CurrentMainLinearUnit, IDList(i), "bx", My.Resources.HeightOffsetWidth)
                        If width <= 174.9999 Then
                            ' IndexOf plus one turns the list position into the part number shown
                            ' to the user.
                            istrings.Add(htb.XBearingParts.IndexOf(bp) + 1)
                        End If
                    End If
                Next
            End If
            Dim msg As IValidatingMessage = Nothing
            Dim index As Integer = 90002
            If istrings.Count > 0 Then
                ' For example, parts with widths 200, 150 and 170 mm give the list 2,3, which is
                ' joined as "2,3" into the format placeholder.
                msg = New ValidatingMessage(index.ToString(), GetStatus(Status.Error), String.Format(My.Resources.XBearingPartHeightOffsetWidthGreaterThan175, String.Join(",", istrings)))
                msg.Token = New ValidatingMessageToken(Me.propertyName)
            End If
            ' Unlike the one-piece checks, this refresh runs whenever the component exists, so the
            ' code is cleared when no part fails.
            RefreshMessageList(msg, index)
        End If
    End Sub

    ''' <summary>
    ''' Y-part version of the part minimum, giving error 90003 from HitBearingCase3.YBearingParts.
    ''' </summary>
    Protected Sub Check_HeightOffsetYBearingPartMinWidth(i As Integer)
        'No. 10
        Dim width As Double = 0.0
        Dim htb As HitBearingCase3 = locPosition.Bearing.GetComponent(Of HitBearingCase3)()
        If htb IsNot Nothing Then
            Dim istrings As New List(Of Integer)
            If (htb.Piece.Equals(BearingPieceType.Multipiece)) Then
                For Each bp As BearingPart In htb.YBearingParts
                    If Not bp.HeightOffsetType.Equals(HeightOffsetType.DontHeightOffset) Then
                        width = bp.HeightOffsetWidth(Linear.mm)
                        Me.ValidatingRange(Of Double)(width, CurrentMainLinearUnit, IDList(i), "bx", My.Resources.HeightOffsetWidth)
                        If width <= 174.9999 Then
                            istrings.Add(htb.YBearingParts.IndexOf(bp) + 1)
                        End If
                    End If
                Next
            End If
            Dim msg As IValidatingMessage = Nothing
            Dim index As Integer = 90003
            If istrings.Count > 0 Then
                msg = New ValidatingMessage(index.ToString(), GetStatus(Status.Error), String.Format(My.Resources.YBearingPartHeightOffsetWidthGreaterThan175, String.Join(",", istrings)))
                msg.Token = New ValidatingMessageToken(Me.propertyName)
            End If
            RefreshMessageList(msg, index)
        End If
    End Sub

    ''' <summary>
    ''' Upper-limit check over the X bearing parts, giving error 90006. The part numbers are joined
    ''' into the design-limit message.
    ''' </summary>
    Protected Sub Check_HeightOffsetBearingPartMaxWidth(i As Integer)
        'NO.10
        Dim width As Double = 0.0
        Dim htb As HitBearingBase = locPosition.Bearing.GetComponent(Of HitBearingBase)()
        If htb IsNot Nothing Then
            Dim istrings As New List(Of Integer)
            If (htb.Piece.Equals(BearingPieceType.Multipiece)) Then
                For Each bp As BearingPart In htb.XBearingParts
                    If Not bp.HeightOffsetType.Equals(HeightOffsetType.DontHeightOffset) Then
                        width = bp.HeightOffsetWidth(Linear.mm)
                        Me.ValidatingRange(Of Double)(width, CurrentMainLinearUnit, IDList(i), "bx", My.Resources.HeightOffsetWidth)
                        ' A strict comparison, unlike the one-piece maximum. A part at exactly
                        ' 507.9999 mm passes, and 508.0 mm is listed.
                        If width > 507.9999 Then
                            istrings.Add(htb.XBearingParts.IndexOf(bp) + 1)
                        End If
                    End If
                Next
            End If
            Dim msg As IValidatingMessage = Nothing
            Dim index As Integer = 90006
            If istrings.Count > 0 Then
                ' The joined part numbers are passed as a format argument. For example, parts 1
                ' and 4 give "1,4".
                msg = New ValidatingMessage(index.ToString(), GetStatus(Status.Error), String.Format(My.Resources.ForDesignReasonsDimensionbxIsLimitedTo500mm, String.Join(",", istrings)))
                msg.Token = New ValidatingMessageToken(Me.propertyName)
            End If
            RefreshMessageList(msg, index)
        End If
    End Sub

    ''' <summary>
    ''' Y-part upper limit, giving error 90007, with the same strict comparison as the X part
    ''' maximum.
    ''' </summary>
    Protected Sub Check_HeightOffsetYBearingPartMaxWidth(i As Integer)
        'No. 12
        Dim width As Double = 0.0
        Dim htb As HitBearingCase3 = locPosition.Bearing.GetComponent(Of HitBearingCase3)()
        If htb IsNot Nothing Then
            Dim istrings As New List(Of Integer)
            If (htb.Piece.Equals(BearingPieceType.Multipiece)) Then
                For Each bp As BearingPart In htb.YBearingParts
                    If Not bp.HeightOffsetType.Equals(HeightOffsetType.DontHeightOffset) Then
                        width = bp.HeightOffsetWidth(Linear.mm)
                        Me.ValidatingRange(Of Double)(width, CurrentMainLinearUnit, IDList(i), "bx", My.Resources.HeightOffsetWidth)
                        If width > 507.9999 Then
                            istrings.Add(htb.YBearingParts.IndexOf(bp) + 1)
                        End If
                    End If
                Next
            End If
            Dim msg As IValidatingMessage = Nothing
            Dim index As Integer = 90007
            If istrings.Count > 0 Then
                msg = New ValidatingMessage(index.ToString(), GetStatus(Status.Error), String.Format(My.Resources.ForDesignReasonsDimensionbxIsLimitedTo500mm, String.Join(",", istrings)))
                msg.Token = New ValidatingMessageToken(Me.propertyName)
            End If
            RefreshMessageList(msg, index)
        End If
    End Sub

    ''' <summary>
    ''' Scans the current selection's element list instead of the bearing. It warns about summed
    ''' elements that have a height offset and whose type contains "-SK".
    ''' </summary>
    Protected Sub Check_HeightOffset_SK(i As Integer)
        '120000
        Dim msg As IValidatingMessage = Nothing, msg_StraightBar As IValidatingMessage = Nothing
        ' If the selection service or its list is missing, both codes are still refreshed below
        ' with Nothing.
        Dim hitSel As IHitSelection = m_serviceContainer.GetService(Of IHitSelection)()
        If hitSel IsNot Nothing Then
            If hitSel.PosElementList IsNot Nothing Then
                Dim i1 As Integer = hitSel.PosElementList.Count - 1
                ' Looping over all elements means several matches still leave at most one message
                ' per code, since later matches overwrite the earlier ones.
                For j As Integer = 0 To i1
                    If TypeOf hitSel.PosElementList(j) Is IHit2SumElements Then
                        Dim ihse As IHit2SumElements = CType(hitSel.PosElementList(j), IHit2SumElements)
                        If ihse.HeightOffset <> HeightOffsetType.DontHeightOffset Then
                            If ihse.Type.Contains("-SK") Then
                                ' The tests are plain substring matches. For example, a type
                                ' containing both "-SK" and "OD" gives 120000.
                                If ihse.Type.Contains("OU") OrElse ihse.Type.Contains("OD") Then
                                    msg = New ValidatingMessage(120000.ToString(), Me.GetStatus(Status.Warning), String.Format(My.Resources.HeightOffsetSKInfo))
                                    msg.Token = New ValidatingMessageToken(Me.propertyName)
                                Else
                                    msg_StraightBar = New ValidatingMessage(120005.ToString(), Me.GetStatus(Status.Warning), String.Format(My.Resources.HeightOffsetSKInfo_StraightBar))
                                    msg_StraightBar.Token = New ValidatingMessageToken(Me.propertyName)
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        End If
        ' Both refreshes always run, so a code whose condition no longer holds is passed Nothing.
        Me.RefreshMessageList(msg, 120000)
        Me.RefreshMessageList(msg_StraightBar, 120005)
    End Sub

    ''' <summary>
    ''' Warning 120001 for a one-piece bearing marked Unsupported that has an X height offset.
    ''' </summary>
    Protected Sub Check_HeightOffsetSupportTypeFixed(i As Integer)
        'No. 2.3
        Dim htb As HitBearingBase = locPosition.Bearing.GetComponent(Of HitBearingBase)()
        If htb IsNot Nothing Then
            Dim index As Integer = 120001
            Dim msg As IValidatingMessage = Nothing
            ' The And operators do not short-circuit, so all three parts are evaluated. The offset
            ' type is compared with zero through its underlying value instead of with
            ' DontHeightOffset.
            If (htb.Piece.Equals(BearingPieceType.OnePiece) And htb.OnePieceSupport.Equals(SupportType.Unsupported) And (htb.HeightOffsetParallelToX.OffsetType) <> 0) Then
                msg = New ValidatingMessage(index.ToString(), GetStatus(Status.Warning), String.Format(My.Resources.ItIsRecommendedToAdhereTobxGreaterhHIT))
                msg.Token = New ValidatingMessageToken(Me.propertyName)
            End If
            RefreshMessageList(msg, index)
        End If
    End Sub

    ''' <summary>
    ''' Y-axis counterpart of code 120001, giving warning 120003 from the HitBearingCase3 Y offset.
    ''' </summary>
    Protected Sub Check_HeightOffsetYSupportTypeFixed(i As Integer)
        'No. 2.3
        Dim htb As HitBearingCase3 = locPosition.Bearing.GetComponent(Of HitBearingCase3)()
        If htb IsNot Nothing Then
            Dim index As Integer = 120003
            Dim msg As IValidatingMessage = Nothing
            If (htb.Piece.Equals(BearingPieceType.OnePiece) And htb.OnePieceSupport.Equals(SupportType.Unsupported) And (htb.HeightOffsetParallelToY.OffsetType) <> 0) Then
                msg = New ValidatingMessage(index.ToString(), GetStatus(Status.Warning), String.Format(My.Resources.ItIsRecommendedToAdhereTobxGreaterhHIT))
                msg.Token = New ValidatingMessageToken(Me.propertyName)
            End If
            RefreshMessageList(msg, index)
        End If
    End Sub


    ''' <summary>
    ''' Collects unsupported, offset X parts from the base component and, if a HitBearingCase3
    ''' component is present, Y parts too. They are reported together under warning 120002.
    ''' </summary>
    Protected Sub Check_HeightOffsetBearingPartSupportTypeFixed(i As Integer)
        'No. 2.2
        Dim htb As HitBearingBase = locPosition.Bearing.GetComponent(Of HitBearingBase)()
        ' Fetched up front but only used when the base component exists, because the whole body
        ' sits inside the htb check.
        Dim htb_C3 As HitBearingCase3 = locPosition.Bearing.GetComponent(Of HitBearingCase3)()
        If htb IsNot Nothing Then
            Dim istrings As New List(Of Integer)
            If (htb.Piece.Equals(BearingPieceType.Multipiece)) Then
                For Each bp As BearingPart In htb.XBearingParts
                    If Not bp.HeightOffsetType.Equals(HeightOffsetType.DontHeightOffset) Then
                        If bp.Support.Equals(SupportType.Unsupported) Then
                            istrings.Add(htb.XBearingParts.IndexOf(bp) + 1)
                        End If
                    End If
                Next
            End If
            ' X and Y part numbers go into one list, so X part 1 and Y part 1 would appear as
            ' "1,1".
            If htb_C3 IsNot Nothing Then
                If (htb_C3.Piece.Equals(BearingPieceType.Multipiece)) Then
                    For Each bp As BearingPart In htb_C3.YBearingParts
                        If Not bp.HeightOffsetType.Equals(HeightOffsetType.DontHeightOffset) Then
                            If bp.Support.Equals(SupportType.Unsupported) Then
                                istrings.Add(htb_C3.YBearingParts.IndexOf(bp) + 1)
                            End If
                        End If
                    Next
                End If
            End If
            Dim msg As IValidatingMessage = Nothing
            Dim index As Integer = 120002
            If istrings.Count > 0 Then
                ' Y parts listed here are also checked separately under code 120004, so the same Y
                ' part can appear in both warnings.
                msg = New ValidatingMessage(index.ToString(), GetStatus(Status.Warning), String.Format(My.Resources.ItIsRecommendedToAdhereTobxGreaterhHIT, String.Join(",", istrings)))
                msg.Token = New ValidatingMessageToken(Me.propertyName)
            End If
            RefreshMessageList(msg, index)
        End If
    End Sub

    ''' <summary>
    ''' Y-only version of the unsupported-part warning, giving code 120004 from HitBearingCase3.
    ''' </summary>
    Protected Sub Check_HeightOffsetYBearingPartSupportTypeFixed(i As Integer)
        '2.3
        Dim htb As HitBearingCase3 = locPosition.Bearing.GetComponent(Of HitBearingCase3)()
        If htb IsNot Nothing Then
            Dim istrings As New List(Of Integer)
            ' One-piece bearings leave the list empty, so 120004 is refreshed with Nothing.
            If (htb.Piece.Equals(BearingPieceType.Multipiece)) Then
                For Each bp As BearingPart In htb.YBearingParts
                    If Not bp.HeightOffsetType.Equals(HeightOffsetType.DontHeightOffset) Then
                        If bp.Support.Equals(SupportType.Unsupported) Then
                            istrings.Add(htb.YBearingParts.IndexOf(bp) + 1)
                        End If
                    End If
                Next
            End If
            Dim msg As IValidatingMessage = Nothing
            Dim index As Integer = 120004
            If istrings.Count > 0 Then
                msg = New ValidatingMessage(index.ToString(), GetStatus(Status.Warning), String.Format(My.Resources.ItIsRecommendedToAdhereTobxGreaterhHIT, String.Join(",", istrings)))
                msg.Token = New ValidatingMessageToken(Me.propertyName)
            End If
            RefreshMessageList(msg, index)
        End If
    End Sub

End Class
