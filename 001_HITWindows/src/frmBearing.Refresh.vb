' Lays out and fills the bearing input form for the current bearing and keeps it in step with
' later model changes. RefreshAllValues stores the passed data in m_BearingData, copies its values
' into the form's controls and then calls SetView. SetView decides which optional sub-panels are
' stacked inside ExtraPanel, and whether pnlBearingType sits in BearingPanel, from the bearing's
' exact runtime type and its Piece value. RefreshValues handles property-change notifications by
' updating only the matching control, and runs SetView again when Piece changes. The list helpers
' rebuild the piece-type and height-offset combo items in a fixed order, and the index-based code
' elsewhere depends on that order.
Imports SellaVia.Common
Imports HIT.Contract
Imports HIT.Project
Imports HIT.Services

Partial Public Class frmBearing
    Inherits frmViewBase
    Implements IView

#Region "  Functions  "

    ''' <summary>
    ''' Every call first moves each optional panel out of ExtraPanel and BearingPanel onto the form
    ''' itself, so the layout below always starts from the same state. It then stacks the panels the
    ''' bearing needs from y = 0 downward, each placed at the sum of the heights above it. Types are
    ''' compared with GetType Is, so a subclass of a listed case does not match its branch and falls
    ''' through to Else.
    ''' </summary>
    Private Sub SetView(ByVal bearing As HitBearingBase)
        ' The panels are reparented to Me instead of being disposed, so the Not
        ' ExtraPanel.Contains checks further down find them outside ExtraPanel and can place them
        ' again.
        If ExtraPanel.Contains(pnlNotchInput) Then
            pnlNotchInput.Parent = Me
        End If
        If ExtraPanel.Contains(EdgeElementLengthPanel) Then
            EdgeElementLengthPanel.Parent = Me
        End If
        If ExtraPanel.Contains(pnlHeightOffset) Then
            pnlHeightOffset.Parent = Me
        End If
        If ExtraPanel.Contains(pnlHeightOffsetY) Then
            pnlHeightOffsetY.Parent = Me
        End If

        ' For HitBearingCase1_1 and HitBearingCase1_2 no branch puts pnlBearingType back into
        ' BearingPanel, so for those types it stays parented to the form.
        If BearingPanel.Contains(pnlBearingType) Then
            pnlBearingType.Parent = Me
        End If

        ' Both Case1 branches are identical. Only the height offset panel is shown, at the top of
        ' ExtraPanel, and only when HeightOffsetAllowed is set.
        If bearing.GetType Is GetType(HitBearingCase1_1) Then
            If ProgramProperties.HeightOffsetAllowed Then
                ' Only the first remaining child is moved out. This clears a case-specific panel
                ' left over from an earlier call before the height offset panel is placed at y =
                ' 0.
                If ExtraPanel.Controls.Count > 0 Then
                    ExtraPanel.Controls(0).Parent = Me
                End If

                If Not ExtraPanel.Contains(pnlHeightOffset) Then
                    pnlHeightOffset.Location = New Point(0, 0)
                    pnlHeightOffset.Width = ExtraPanel.ClientSize.Width
                    pnlHeightOffset.Parent = ExtraPanel
                End If
            End If
        ElseIf bearing.GetType Is GetType(HitBearingCase1_2) Then
            If ProgramProperties.HeightOffsetAllowed Then
                If ExtraPanel.Controls.Count > 0 Then
                    ExtraPanel.Controls(0).Parent = Me
                End If

                If Not ExtraPanel.Contains(pnlHeightOffset) Then
                    pnlHeightOffset.Location = New Point(0, 0)
                    pnlHeightOffset.Width = ExtraPanel.ClientSize.Width
                    pnlHeightOffset.Parent = ExtraPanel
                End If
            End If
        ElseIf bearing.GetType Is GetType(HitBearingCase2) AndAlso bearing.Piece = BearingPieceType.OnePiece Then
            pnlBearingType.Location = New Point(0, 0)
            pnlBearingType.Width = ExtraPanel.Width
            pnlBearingType.Parent = BearingPanel
            If ExtraPanel.Controls.Count > 0 Then
                ExtraPanel.Controls(0).Parent = Me
            End If

            If bearing.Piece = BearingPieceType.OnePiece AndAlso Not ExtraPanel.Contains(pnlNotchInput) Then
                pnlNotchInput.Location = New Point(0, 0)
                pnlNotchInput.Width = ExtraPanel.ClientSize.Width
                pnlNotchInput.Parent = ExtraPanel
            End If
            If ProgramProperties.HeightOffsetAllowed And bearing.Piece = BearingPieceType.OnePiece AndAlso Not ExtraPanel.Contains(pnlHeightOffset) Then
                ' The height offset panel starts right below the notch panel. For example, a notch
                ' panel 60 high puts it at y = 60.
                pnlHeightOffset.Location = New Point(0, pnlNotchInput.Height)
                pnlHeightOffset.Width = ExtraPanel.ClientSize.Width
                pnlHeightOffset.Parent = ExtraPanel
            End If

        ElseIf bearing.GetType Is GetType(HitBearingCase3) AndAlso bearing.Piece = BearingPieceType.OnePiece Then
            pnlBearingType.Location = New Point(0, 0)
            pnlBearingType.Width = ExtraPanel.Width
            pnlBearingType.Parent = BearingPanel
            If ExtraPanel.Controls.Count > 0 AndAlso
                ExtraPanel.Controls(0) IsNot ExtraCase3Panel Then
                ExtraPanel.Controls(0).Parent = Me
            End If

            ExtraCase3Panel.Location = New Point(0, 0)
            ExtraCase3Panel.Width = ExtraPanel.ClientSize.Width
            ExtraCase3Panel.Parent = ExtraPanel

            pnlNotchInput.Location = New Point(0, ExtraCase3Panel.Height)
            pnlNotchInput.Width = ExtraPanel.ClientSize.Width
            pnlNotchInput.Parent = ExtraPanel

            If ProgramProperties.HeightOffsetAllowed Then
                pnlHeightOffset.Location = New Point(0, ExtraCase3Panel.Height + pnlNotchInput.Height)
                pnlHeightOffset.Width = ExtraPanel.ClientSize.Width
                pnlHeightOffset.Parent = ExtraPanel
            End If
            ' Each layout pass writes to the model and sets the Case3 bearing's Y-direction offset
            ' type to Keine. This branch shows no Y offset panel.
            CType(bearing, HitBearingCase3).HeightOffsetParallelToY.OffsetType = HeightOffsetType.Keine
        ElseIf bearing.GetType Is GetType(HitBearingCase4) Then
            pnlBearingType.Location = New Point(0, 0)
            pnlBearingType.Width = ExtraPanel.Width
            pnlBearingType.Parent = BearingPanel
            ' The same pattern as Case3 applies: keep ExtraCase4Panel if it is first, otherwise
            ' move the first child out.
            If ExtraPanel.Controls.Count > 0 AndAlso
                ExtraPanel.Controls(0) IsNot ExtraCase4Panel Then
                ExtraPanel.Controls(0).Parent = Me
            End If

            ' ExtraCase4Panel is added for every Piece value. The notch panel and the offset
            ' panels below are added only for OnePiece.
            ExtraCase4Panel.Location = New Point(0, 0)
            ExtraCase4Panel.Width = ExtraPanel.ClientSize.Width
            ExtraCase4Panel.Parent = ExtraPanel

            If bearing.Piece = BearingPieceType.OnePiece AndAlso Not ExtraPanel.Contains(pnlNotchInput) Then
                ' The top panel's height is read through ExtraPanel.Controls(0). When
                ' ExtraCase4Panel is the only child, that is the panel placed just above.
                pnlNotchInput.Location = New Point(0, ExtraPanel.Controls(0).Height)
                pnlNotchInput.Width = ExtraPanel.ClientSize.Width
                pnlNotchInput.Parent = ExtraPanel
            End If

            If ProgramProperties.HeightOffsetAllowed And bearing.Piece = BearingPieceType.OnePiece AndAlso Not ExtraPanel.Contains(pnlHeightOffset) Then
                pnlHeightOffset.Location = New Point(0, ExtraPanel.Controls(0).Height + pnlNotchInput.Height)
                pnlHeightOffset.Width = ExtraPanel.ClientSize.Width
                pnlHeightOffset.Parent = ExtraPanel
            End If

            If ProgramProperties.HeightOffsetAllowed And bearing.Piece = BearingPieceType.OnePiece AndAlso Not ExtraPanel.Contains(pnlHeightOffsetY) Then
                ' The Y offset panel sits below all three panels before it. For example, heights
                ' of 80, 50 and 40 give y = 170.
                pnlHeightOffsetY.Location = New Point(0, ExtraPanel.Controls(0).Height + pnlNotchInput.Height + pnlHeightOffset.Height)
                pnlHeightOffsetY.Width = ExtraPanel.ClientSize.Width
                pnlHeightOffsetY.Parent = ExtraPanel
            End If

        ElseIf bearing.GetType Is GetType(HitBearingCase5) Then
            pnlBearingType.Location = New Point(0, 0)
            pnlBearingType.Width = ExtraPanel.Width
            pnlBearingType.Parent = BearingPanel
            If ExtraPanel.Controls.Count > 0 AndAlso
                ExtraPanel.Controls(0) IsNot ExtraCase5Panel Then
                ExtraPanel.Controls(0).Parent = Me
            End If

            ExtraCase5Panel.Location = New Point(0, 0)
            ExtraCase5Panel.Width = ExtraPanel.ClientSize.Width
            ExtraCase5Panel.Parent = ExtraPanel

            If bearing.Piece = BearingPieceType.OnePiece AndAlso Not ExtraPanel.Contains(pnlNotchInput) Then
                pnlNotchInput.Location = New Point(0, ExtraPanel.Controls(0).Height)
                pnlNotchInput.Width = ExtraPanel.ClientSize.Width
                pnlNotchInput.Parent = ExtraPanel
            End If

            ' The edge element length panel is added for Case5 whatever the Piece value. Its
            ' position skips the notch height when the notch panel is absent. For example, a top
            ' panel of 80 gives y = 80 without the notch panel and y = 130 with a notch panel 50
            ' high.
            If Not ExtraPanel.Contains(EdgeElementLengthPanel) Then
                EdgeElementLengthPanel.Location = New Point(0, ExtraPanel.Controls(0).Height + If(ExtraPanel.Contains(pnlNotchInput), pnlNotchInput.Height, 0))
                EdgeElementLengthPanel.Width = ExtraPanel.ClientSize.Width
                EdgeElementLengthPanel.Parent = ExtraPanel
            End If

            If ProgramProperties.HeightOffsetAllowed And bearing.Piece = BearingPieceType.OnePiece AndAlso Not ExtraPanel.Contains(pnlHeightOffset) Then
                ' The notch height is added without a check here. That is consistent because this
                ' line runs only for OnePiece, the case in which the notch panel was placed above.
                pnlHeightOffset.Location = New Point(0, ExtraPanel.Controls(0).Height + pnlNotchInput.Height + EdgeElementLengthPanel.Height)
                pnlHeightOffset.Width = ExtraPanel.ClientSize.Width
                pnlHeightOffset.Parent = ExtraPanel
            End If
            If ProgramProperties.HeightOffsetAllowed And bearing.Piece = BearingPieceType.OnePiece AndAlso Not ExtraPanel.Contains(pnlHeightOffsetY) Then
                pnlHeightOffsetY.Location = New Point(0, ExtraPanel.Controls(0).Height + pnlNotchInput.Height + EdgeElementLengthPanel.Height + pnlHeightOffset.Height)
                pnlHeightOffsetY.Width = ExtraPanel.ClientSize.Width
                pnlHeightOffsetY.Parent = ExtraPanel
            End If
        ElseIf bearing.GetType Is GetType(HitBearingCase6) Then
            ' A Case6 bearing gets its case panel, the notch panel and a single height offset
            ' panel, but no Y offset panel.
            pnlBearingType.Location = New Point(0, 0)
            pnlBearingType.Width = ExtraPanel.Width
            pnlBearingType.Parent = BearingPanel
            If ExtraPanel.Controls.Count > 0 AndAlso
                ExtraPanel.Controls(0) IsNot ExtraCase6Panel Then
                ExtraPanel.Controls(0).Parent = Me
            End If

            ExtraCase6Panel.Location = New Point(0, 0)
            ExtraCase6Panel.Width = ExtraPanel.ClientSize.Width
            ExtraCase6Panel.Parent = ExtraPanel

            If bearing.Piece = BearingPieceType.OnePiece AndAlso Not ExtraPanel.Contains(pnlNotchInput) Then
                pnlNotchInput.Location = New Point(0, ExtraPanel.Controls(0).Height)
                pnlNotchInput.Width = ExtraPanel.ClientSize.Width
                pnlNotchInput.Parent = ExtraPanel
            End If

            If ProgramProperties.HeightOffsetAllowed And bearing.Piece = BearingPieceType.OnePiece AndAlso Not ExtraPanel.Contains(pnlHeightOffset) Then
                pnlHeightOffset.Location = New Point(0, ExtraPanel.Controls(0).Height + pnlNotchInput.Height)
                pnlHeightOffset.Width = ExtraPanel.ClientSize.Width
                pnlHeightOffset.Parent = ExtraPanel
            End If
        Else

            ' Any other type lands here, including a Multipiece Case2 or Case3 and subclasses of
            ' the listed cases. For a Multipiece bearing, nothing is placed into ExtraPanel.
            pnlBearingType.Location = New Point(0, 0)
            pnlBearingType.Width = ExtraPanel.Width
            pnlBearingType.Parent = BearingPanel
            If ExtraPanel.Controls.Count > 0 Then
                ExtraPanel.Controls(0).Parent = Me
            End If

            If bearing.Piece = BearingPieceType.OnePiece AndAlso Not ExtraPanel.Contains(pnlNotchInput) Then
                pnlNotchInput.Location = New Point(0, 0)
                pnlNotchInput.Width = ExtraPanel.ClientSize.Width
                pnlNotchInput.Parent = ExtraPanel
            End If
            If ProgramProperties.HeightOffsetAllowed And bearing.Piece = BearingPieceType.OnePiece AndAlso Not ExtraPanel.Contains(pnlHeightOffset) Then
                pnlHeightOffset.Location = New Point(0, pnlNotchInput.Height)
                pnlHeightOffset.Width = ExtraPanel.ClientSize.Width
                pnlHeightOffset.Parent = ExtraPanel
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns without doing anything when data is Nothing. Otherwise data must be a
    ''' HitBearingBase, because the CType to HitBearingBase below fails for any other type. The
    ''' piece combo index is set before the fill calls and before the visibility check, which reads
    ''' SelectedIndex.
    ''' </summary>
    Private Sub RefreshAllValues(ByVal data As IBearingData, Optional setDefaultValue As Boolean = False)
        If data Is Nothing Then
            Return
        End If
        SetConcreteCoverComboBoxValues()

        ' DefaultValues
        m_BearingData = data
        Dim bearing As HitBearingBase = CType(data, HitBearingBase)
        ' With setDefaultValue, the design code's BearingTypeDefault is written to both the combo
        ' and the model's Piece, so the two agree.
        If setDefaultValue Then
            Dim code As DesignCode = CType(DirectCast(ApplicationServices.GetInstance().GetService(GetType(IDesignCodeService)), IDesignCodeService).Code, DesignCode)
            BearingPieceTypeComboBox.SelectedIndex = code.BearingTypeDefault
            DirectCast(m_BearingData, HitBearingBase).Piece = code.BearingTypeDefault
        Else
            ' Set BearingTyp
            If DirectCast(m_BearingData, HitBearingBase).Piece < BearingPieceTypeComboBox.Items.Count Then
                BearingPieceTypeComboBox.SelectedIndex = DirectCast(m_BearingData, HitBearingBase).Piece
            Else
                BearingPieceTypeComboBox.SelectedIndex = 0
                DirectCast(m_BearingData, HitBearingBase).Piece = 0
            End If
        End If

        FillBearingSideLengthComboBox()
        FillEdgeElementLengthComboBox()

        ' Index 0 is OnePiece, given the order SetBearingListBoxItemList adds items. So the
        ' support type combo shows only for one-piece bearings that allow a shifted support.
        SupportTypeImageCombo.Visible = bearing.ShiftSupportAllowed And BearingPieceTypeComboBox.SelectedIndex = 0

        ' The OnePieceSupport value is converted to an Integer and used as the combo index, so the
        ' enum order must match the combo's item order.
        SupportTypeImageCombo.SelectedIndex = CType(DirectCast(m_BearingData, HitBearingBase).OnePieceSupport, Integer)
        txtNotchStart.Text = LocAppMeasureUnit.ValueToStringWithFormat(DirectCast(m_BearingData, HitBearingBase).NotchStart(LocAppMeasureUnit.MainLinearUnit), EVarNameID.bearingNotchStart)
        txtNotchEnd.Text = LocAppMeasureUnit.ValueToStringWithFormat(DirectCast(m_BearingData, HitBearingBase).NotchEnd(LocAppMeasureUnit.MainLinearUnit), EVarNameID.bearingNotchEnd)
        ' The exact type check decides which point-support controls are loaded from the model.
        ' Other types leave those controls untouched.
        If m_BearingData.GetType Is GetType(HitBearingCase4) Then
            CornerPointSupportCase4CheckBox.Checked = CType(m_BearingData, HitBearingCase4).CornerPointSupport
        ElseIf m_BearingData.GetType Is GetType(HitBearingCase5) Then
            LeftPointSupportCase5CheckBox.Checked = CType(m_BearingData, HitBearingCase5).LeftPointSupport
            CornerPointSupportCase5CheckBox.Checked = CType(m_BearingData, HitBearingCase4).CornerPointSupport
            RightPointSupportCase5CheckBox.Checked = CType(m_BearingData, HitBearingCase5).RightPointSupport
        ElseIf m_BearingData.GetType Is GetType(HitBearingCase6) Then
            ' Both radio buttons are set from the same flag, so exactly one of them ends up
            ' checked.
            PointSupportCase6RadioButton.Checked = CType(m_BearingData, HitBearingCase6).PointSupport
            LineSupportCase6RadioButton.Checked = Not CType(m_BearingData, HitBearingCase6).PointSupport
        End If

        RefreshBearingPartTable()
        Dim pos As HitPosition = DirectCast(ViewController.Model, HitPosition)
        ' The edge element panel is visible only when the geometry case is "Case5" and the design
        ' code name equals one of the listed strings exactly.
        EdgeElementLengthPanel.Visible = pos.Geometry.GeometryCase = "Case5" AndAlso ((pos.GeneralStatements.DesignCode = "DIN 1045-1 HIT2") Or (pos.GeneralStatements.DesignCode = "SIA 262 HIT2") Or
                (pos.GeneralStatements.DesignCode = "CZ HIT2") Or (pos.GeneralStatements.DesignCode = "CZ EC2 HIT2") Or
                (pos.GeneralStatements.DesignCode = "BS HIT2") Or (pos.GeneralStatements.DesignCode = "PL HIT2") Or
                (pos.GeneralStatements.DesignCode = "A HIT2") Or (pos.GeneralStatements.DesignCode = "NL HIT2") Or
                (pos.GeneralStatements.DesignCode = "SWE HIT2") Or (pos.GeneralStatements.DesignCode = "SWE EC2 HIT2") Or
                (pos.GeneralStatements.DesignCode = "EC2 CZ HIT2") Or (pos.GeneralStatements.DesignCode = "ETA HIT2") Or
                (pos.GeneralStatements.DesignCode = "US HIT2") Or (pos.GeneralStatements.DesignCode = "BEL HIT2"))

        RefreshHeightOffset()
        ' SetView is given the bearing component of the current model position, which is not
        ' necessarily the data argument stored above.
        Dim myBearing As HitBearingBase = CType(pos.Bearing.GetComponent(Of HitBearingBase), HitBearingBase)
        SetView(myBearing)
    End Sub

    ''' <summary>
    ''' Handles property-change notifications whose names are dot-separated paths. The full name is
    ''' matched first, then the second segment on its own, so one notification can update controls
    ''' in both passes.
    ''' </summary>
    Private Sub RefreshValues(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        Dim namesArray() As String = e.PropertyName.Split(New Char() {"."c})

        If namesArray.Length <> 0 Then
            Dim pos = CType(ViewController.Model, HitPosition)
            Dim myBearing = CType(pos.Bearing.GetComponent(Of HitBearingBase), HitBearingBase)
            Select Case e.PropertyName
                ' sender must be the changed BearingPart. Its position in XBearingParts is used as
                ' the grid row index, which assumes the grid rows follow the list order one to
                ' one. x0 and l are shown in SlabLinearUnit and the width in MainLinearUnit.
                Case "BearingPart.x0", "BearingPart.l", "BearingPart.HeightOffsetWidth"
                    Dim part As BearingPart = CType(sender, BearingPart)
                    Dim indexe As Integer = myBearing.XBearingParts.IndexOf(CType(sender, BearingPart))
                    If indexe > -1 Then
                        If e.PropertyName.Equals("BearingPart.x0") Then
                            XBearingDataGridView.Rows(indexe).Cells("X_x0").Value = _
                                LocAppMeasureUnit.ValueToStringWithFormat(part.x0(LocAppMeasureUnit.SlabLinearUnit), EVarNameID.bearingPartX0)
                        ElseIf e.PropertyName.Equals("BearingPart.HeightOffsetWidth") Then
                            XBearingDataGridView.Rows(indexe).Cells("X_ComponentWidth").Value = _
                                LocAppMeasureUnit.ValueToStringWithFormat(part.HeightOffsetWidth(LocAppMeasureUnit.MainLinearUnit), EVarNameID.bearingPartComponentWidth)
                        Else
                            XBearingDataGridView.Rows(indexe).Cells("X_L").Value = _
                                LocAppMeasureUnit.ValueToStringWithFormat(part.l(LocAppMeasureUnit.SlabLinearUnit), EVarNameID.bearingPartL)
                        End If
                    Else
                        ' A part that is not in the X list is looked up in the Case3 Y list. If
                        ' the bearing is not Case3, or the part is in neither list, no grid cell
                        ' changes.
                        Dim myCase3 = CType(pos.Bearing.GetComponent(Of HitBearingCase3), HitBearingCase3)
                        If myCase3 IsNot Nothing Then
                            indexe = myCase3.YBearingParts.IndexOf(part)
                            If indexe > -1 Then
                                If e.PropertyName.Equals("BearingPart.x0") Then
                                    YBearingDataGridView.Rows(indexe).Cells("Y_x0").Value = _
                                        LocAppMeasureUnit.ValueToStringWithFormat(part.x0(LocAppMeasureUnit.SlabLinearUnit), EVarNameID.bearingPartX0)

                                ElseIf e.PropertyName.Equals("BearingPart.HeightOffsetWidth") Then
                                    YBearingDataGridView.Rows(indexe).Cells("Y_ComponentWidth").Value = _
                                        LocAppMeasureUnit.ValueToStringWithFormat(part.HeightOffsetWidth(LocAppMeasureUnit.MainLinearUnit), EVarNameID.bearingPartComponentWidth)
                                Else
                                    YBearingDataGridView.Rows(indexe).Cells("Y_L").Value = _
                                        LocAppMeasureUnit.ValueToStringWithFormat(part.l(LocAppMeasureUnit.SlabLinearUnit), EVarNameID.bearingPartL)
                                End If

                            End If
                        End If
                    End If

                Case "HeightOffsetParallelToX.Width"
                    ' The X width always comes from m_BearingData, the object stored by
                    ' RefreshAllValues, and not from the model's bearing component.
                    Dim bearing As HitBearingBase = TryCast(m_BearingData, HitBearingBase)
                    txtHeightOffsetWidthX.Text = LocAppMeasureUnit.ValueToStringWithFormat(bearing.HeightOffsetParallelToX.Width(LocAppMeasureUnit.MainLinearUnit), EVarNameID.heightOffsetWidth)

                Case "HeightOffsetParallelToY.Width"
                    ' The Y width exists only on HitBearingCase3, so this update assumes the
                    ' stored data is a Case3 bearing.
                    Dim case3 As HitBearingCase3 = TryCast(m_BearingData, HitBearingCase3)
                    txtHeightOffsetWidthY.Text = LocAppMeasureUnit.ValueToStringWithFormat(case3.HeightOffsetParallelToY.Width(LocAppMeasureUnit.MainLinearUnit), EVarNameID.heightOffsetWidth)

                ' The concrete cover choices are rebuilt whenever a part is added or a part's
                ' cover changes.
                Case "BearingPartList.Add", "BearingPart.ConcreteCover"
                    SetConcreteCoverComboBoxValues()
            End Select


            ' Only the second path segment is checked here. For example, "BearingPart.l" yields
            ' "l", which matches none of these cases.
            If namesArray.Length > 1 Then
                Select Case namesArray(1)
                    Case "NotchStart"
                        txtNotchStart.Text = LocAppMeasureUnit.ValueToStringWithFormat(myBearing.NotchStart(LocAppMeasureUnit.MainLinearUnit), EVarNameID.bearingNotchStart)
                    Case "NotchEnd"
                        txtNotchEnd.Text = LocAppMeasureUnit.ValueToStringWithFormat(myBearing.NotchEnd(LocAppMeasureUnit.MainLinearUnit), EVarNameID.bearingNotchEnd)
                    Case "Piece"
                        ' Set Bearing Item List, Support Image list
                        setBearingSupportTypeComboBox()
                        ' After a Piece change, the support combo is refilled first and then the
                        ' panel layout is rebuilt for the new piece type.
                        SetView(myBearing)
                End Select
            End If
        End If
    End Sub
    ''' <summary>
    ''' Nothing is done before RefreshAllValues has set m_BearingData. The combo's item order
    ''' defines the index-to-Piece mapping that RefreshAllValues relies on when it uses Piece as
    ''' SelectedIndex.
    ''' </summary>
    Private Sub SetBearingListBoxItemList()
        If m_BearingData Is Nothing Then
            Return
        End If

        Dim pos = CType(ViewController.Model, HitPosition)

        ' The list is rebuilt only when it holds exactly one item. The order of adding makes
        ' OnePiece (continuous) index 0 and Multipiece (divided) index 1.
        If BearingPieceTypeComboBox.Items.Count = 1 Then
            BearingPieceTypeComboBox.Items.Clear()
            ' "Durchgehendes Lager"
            BearingPieceTypeComboBox.Items.Add(New ImageComboItem(My.Resources.InputResources.Continuous, CType(BearingPieceType.OnePiece, Integer), BearingPieceType.OnePiece))
            ' Devide in 2 Parts
            BearingPieceTypeComboBox.Items.Add(New ImageComboItem(My.Resources.InputResources.DevidedInManyParts, CType(BearingPieceType.Multipiece, Integer), BearingPieceType.Multipiece))
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the X height offset type list only when it already holds items, and only after
    ''' m_BearingData is set. The add order gives index 0 = Keine, 1 = OU, 2 = OD and 3 = WALL.
    ''' </summary>
    Private Sub SetHeightOffsetListBoxItemList()
        If m_BearingData Is Nothing Then
            Return
        End If

        Dim pos = CType(ViewController.Model, HitPosition)

        If cbxHeightOffsetTypeX.Items.Count > 0 Then
            cbxHeightOffsetTypeX.Items.Clear()
            cbxHeightOffsetTypeX.Items.Add(New ImageComboItem("-", CType(HeightOffsetType.Keine, Integer), HeightOffsetType.Keine))
            cbxHeightOffsetTypeX.Items.Add(New ImageComboItem("OU", CType(HeightOffsetType.OU, Integer), HeightOffsetType.OU))
            cbxHeightOffsetTypeX.Items.Add(New ImageComboItem("OD", CType(HeightOffsetType.OD, Integer), HeightOffsetType.OD))
            cbxHeightOffsetTypeX.Items.Add(New ImageComboItem("WALL", CType(HeightOffsetType.WALL, Integer), HeightOffsetType.WALL))
            ' After rebuilding, the selection always goes back to the first item, Keine, whatever
            ' was selected before.
            cbxHeightOffsetTypeX.SelectedIndex = 0
        End If
    End Sub

#End Region

End Class
