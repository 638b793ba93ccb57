' Fills and refreshes the bearing form's controls from the bearing object in m_BearingData, and
' writes two combo box choices back into it. Which controls get filled depends on the runtime type
' of that object: HitBearingCase3 adds the Y bearing grid, Y height offset and side length
' choices, and HitBearingCase5 adds the edge element length choices. RefreshMearsureUnits
' reconverts the displayed strings and headers when the application's units change, so it relies
' on CurrentMainLinearUnit and CurrentSlabLinearUnit still holding the units that are on screen
' during the call. FillConcreteCoverComboBox builds the cover item lists and then calls
' SetConcreteCoverComboBoxValues, which selects items by their index in the design code's cover
' list.
Imports SellaVia.Common
Imports SellaVia.Windows
Imports SellaVia.Data
Imports SellaVia.Measurement
Imports HIT.Project
Imports HIT.Contract
Partial Public Class frmBearing
    Inherits frmViewBase

    ''' <summary>
    ''' Offers 250 mm, 333 mm and 500 mm, shown in the current main linear unit, and selects the
    ''' entry matching the bearing's side length. Only a HitBearingCase3 gets these entries; for any
    ''' other bearing the combo box is left untouched.
    ''' </summary>
    Private Sub FillBearingSideLengthComboBox()
        Dim bearingCase3 = TryCast(m_BearingData, HitBearingCase3)
        If bearingCase3 IsNot Nothing Then
            Dim currentBearingSideLength As Double = bearingCase3.BearingSideLength(Linear.mm)

            Dim possibleLengthValues As New List(Of Linear)
            possibleLengthValues.Add(Linear.Create(25, Linear.cm)) ' optimum initial state
            ' Under "US HIT2" the 333 mm entry is left out, so index 1 means 500 mm there rather
            ' than 333 mm.
            If CType(ViewController.Model, HitPosition).GeneralStatements.DesignCode <> "US HIT2" Then
                possibleLengthValues.Add(Linear.Create(333, Linear.mm)) ' constrains
            End If
            possibleLengthValues.Add(Linear.Create(50, Linear.cm)) ' maximum

            Dim selectIndex As Integer = 0
            cbxBearingSideLength.Items.Clear()
            For i As Integer = 0 To possibleLengthValues.Count - 1
                cbxBearingSideLength.Items.Add(locAppMeasureUnit.ValueToStringWithFormat(possibleLengthValues(i).Value(CurrentMainLinearUnit), EVarNameID.BearingSideLength))
                ' Lengths are compared in mm within 0.001 mm to avoid exact floating-point
                ' equality. If nothing matches, index 0 (250 mm) stays selected, e.g. a stored 333
                ' mm under "US HIT2" shows as 250 mm.
                If Math.Abs(possibleLengthValues(i).Value(Linear.mm) - currentBearingSideLength) < 0.001 Then
                    selectIndex = i
                End If
            Next

            cbxBearingSideLength.SelectedIndex = selectIndex
        End If
    End Sub

    ''' <summary>
    ''' Same scheme as the side length: 500 mm and 1000 mm are offered for a HitBearingCase5, and
    ''' index 0 is selected when the current edge element length matches neither within 0.001 mm.
    ''' </summary>
    Private Sub FillEdgeElementLengthComboBox()
        Dim bearingCase5 = TryCast(m_BearingData, HitBearingCase5)
        If bearingCase5 IsNot Nothing Then
            Dim currentLength As Double = bearingCase5.EdgeElementLength(Linear.mm)

            Dim possibleLengthValues As New List(Of Linear)
            possibleLengthValues.Add(Linear.Create(50, Linear.cm)) ' optimum initial state
            possibleLengthValues.Add(Linear.Create(100, Linear.cm)) ' maximum

            Dim selectIndex As Integer = 0
            cbxEdgeElementLength.Items.Clear()
            For i As Integer = 0 To possibleLengthValues.Count - 1
                cbxEdgeElementLength.Items.Add(locAppMeasureUnit.ValueToStringWithFormat(possibleLengthValues(i).Value(CurrentMainLinearUnit), EVarNameID.EdgeElementLenght))
                If Math.Abs(possibleLengthValues(i).Value(Linear.mm) - currentLength) < 0.001 Then
                    selectIndex = i
                End If
            Next

            cbxEdgeElementLength.SelectedIndex = selectIndex
        End If
    End Sub

    ''' <summary>
    ''' Piece index 0 hides both bearing panels and shows the one-piece support combo only when
    ''' bearing data exists and allows shift support. Index 1 shows the X panel, shows the Y panel
    ''' only for HitBearingCase3, and hides the support combo. Any other index (such as -1) hides
    ''' both panels and leaves the support combo as it was.
    ''' </summary>
    Private Sub SetXYBearingPanelAndSupportTypeImageComboVisibility()
        Dim xVisible As Boolean = False
        Dim yVisible As Boolean = False
        Select Case BearingPieceTypeComboBox.SelectedIndex
            Case 0  'one bearing piece
                xVisible = False
                yVisible = False
                ' AndAlso skips the DirectCast when there is no bearing data; a non-HitBearingBase
                ' object would make the cast throw.
                SupportTypeImageCombo.Visible = (m_BearingData IsNot Nothing AndAlso DirectCast(m_BearingData, HitBearingBase).ShiftSupportAllowed)
            Case 1 'two bearing pieces
                xVisible = True
                yVisible = TypeOf m_BearingData Is HitBearingCase3
                SupportTypeImageCombo.Visible = False
        End Select
        ' ExtraPanel moves up to sit directly below the lowest visible bearing panel, or takes the
        ' X panel's place when neither panel is shown. When pnlBearingType sits directly on the
        ' form, ExtraPanel is placed at the top instead.
        If pnlBearingType.Parent Is Me Then
            ExtraPanel.Top = 0
        Else
            If yVisible Then
                ExtraPanel.Top = YBearingPanel.Top + YBearingPanel.Height
            Else
                If xVisible Then
                    ExtraPanel.Top = XBearingPanel.Top + XBearingPanel.Height
                Else
                    ExtraPanel.Top = XBearingPanel.Top
                End If
            End If
        End If
        XBearingPanel.Visible = xVisible
        YBearingPanel.Visible = yVisible
    End Sub

    ''' <summary>
    ''' For Case3 geometry with a one-piece bearing, every Y part is forced to Fixed and the
    ''' Unsupported entry is removed from the Y support column, its images and each row's cell. In
    ''' every other situation the entry is put back when it is missing. Because the branches check
    ''' for the entry first, calling this repeatedly removes it at most once and reinserts it at
    ''' most once.
    ''' </summary>
    Private Sub setBearingSupportTypeComboBox()
        Dim hitPos As HitPosition = DirectCast(ViewController.Model, HitPosition)
        Dim bearingCase As HitBearingCase3 = DirectCast(hitPos.Bearing.GetComponent(Of HitBearingCase3)(), HitBearingCase3)
        If bearingCase IsNot Nothing Then
            ' IndexOf returns -1 once Unsupported has already been removed, which is the state
            ' both branches test for.
            Dim freeSupportIndex As Integer = Y_SupportType.Items.IndexOf(SupportType.Unsupported.ToString())
            If hitPos.Geometry.GeometryCase = "Case3" AndAlso bearingCase.Piece = BearingPieceType.OnePiece Then
                ' only one y bearing remains -> in this case it cannot be free
                If YBearingDataGridView.IsCurrentCellInEditMode Then
                    ' A pending cell edit is committed first, so the editing control does not keep
                    ' a value that is about to disappear from the item list.
                    YBearingDataGridView.EndEdit()
                End If

                ' handle data
                For i As Integer = 0 To bearingCase.YBearingParts.Count - 1
                    bearingCase.YBearingParts(i).Support = SupportType.Fixed
                Next

                ' handle view
                If freeSupportIndex >= 0 Then
                    Y_SupportType.Items.RemoveAt(freeSupportIndex)
                    m_yBearingSupportTypeImageList.Images.RemoveAt(freeSupportIndex)

                    For Each row As DataGridViewRow In YBearingDataGridView.Rows
                        Dim ySupportTypeCell As ImageComboBoxCell = DirectCast(row.Cells("Y_SupportType"), ImageComboBoxCell)
                        ' A cell that currently shows Unsupported gets the part's new Fixed value
                        ' before the item is removed. Otherwise the cell would keep a value that
                        ' is no longer in its list.
                        If Object.Equals(ySupportTypeCell.Items(freeSupportIndex), ySupportTypeCell.FormattedValue) Then
                            ySupportTypeCell.Value = bearingCase.YBearingParts(ySupportTypeCell.RowIndex).Support.ToString()
                        End If
                        ySupportTypeCell.Items.RemoveAt(freeSupportIndex)
                        If ySupportTypeCell.ImageList.Images.Count > m_yBearingSupportTypeImageList.Images.Count Then
                            ' the contract is, that 'additionally' images come last
                            ' that is, m_yBearingSupportTypeImageList is a real subset of ySupportTypeCell.ImageList
                            ySupportTypeCell.ImageList.Images.RemoveAt(freeSupportIndex)
                        End If
                    Next
                End If
            Else
                If freeSupportIndex < 0 Then
                    ' Unsupported goes back in as the first item. The shared image list is rebuilt
                    ' in full from SupportTypeImageList, so item and image positions line up
                    ' again.
                    Y_SupportType.Items.Insert(0, SupportType.Unsupported.ToString())
                    m_yBearingSupportTypeImageList.Images.Clear()
                    For i As Integer = 0 To SupportTypeImageList.Images.Count - 1
                        m_yBearingSupportTypeImageList.Images.Add(SupportTypeImageList.Images.Keys(i), SupportTypeImageList.Images(i))
                    Next
                    For Each row As DataGridViewRow In YBearingDataGridView.Rows
                        Dim ySupportTypeCell As ImageComboBoxCell = DirectCast(row.Cells("Y_SupportType"), ImageComboBoxCell)
                        ' handle view
                        ySupportTypeCell.Items.Insert(0, SupportType.Unsupported.ToString())
                        ' A cell's image list is rebuilt only when it has fewer images than the
                        ' shared list, i.e. when its Unsupported image was removed earlier.
                        If ySupportTypeCell.ImageList.Images.Count < m_yBearingSupportTypeImageList.Images.Count Then
                            ySupportTypeCell.ImageList.Images.Clear()
                            For i As Integer = 0 To SupportTypeImageList.Images.Count - 1
                                ySupportTypeCell.ImageList.Images.Add(SupportTypeImageList.Images.Keys(i), SupportTypeImageList.Images(i))
                            Next
                        End If
                    Next
                    Y_SupportType.DataGridView.Update()
                End If
            End If

            ' Toggling twice leaves Visible unchanged. The round trip makes the grid lay out and
            ' redraw the column, so the changed item lists show up.
            Y_SupportType.Visible = Not Y_SupportType.Visible
            Y_SupportType.Visible = Not Y_SupportType.Visible


        End If
    End Sub

    Private Sub BearingPieceTypeComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BearingPieceTypeComboBox.SelectedIndexChanged
        ' Panel visibility is updated before the piece type is written to the bearing data. The
        ' combo index is cast directly to BearingPieceType, so the item order must match the enum
        ' values.
        SetXYBearingPanelAndSupportTypeImageComboVisibility()
        DirectCast(m_BearingData, HitBearingBase).Piece = CType(BearingPieceTypeComboBox.SelectedIndex, BearingPieceType)
    End Sub

    Private Sub SupportTypeImageCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SupportTypeImageCombo.SelectedIndexChanged
        ' The selected index is cast directly to SupportType, so the image combo's item order must
        ' match the enum values.
        DirectCast(m_BearingData, HitBearingBase).OnePieceSupport = CType(SupportTypeImageCombo.SelectedIndex, SupportType)
    End Sub


    ''' <summary>
    ''' Runs only when the displayed main unit differs from the application's. Each length item is
    ''' parsed with CDbl, converted from the old unit to the new one and reformatted. The new string
    ''' is inserted at i and the old item, now at i+1, is removed, which keeps the count and order,
    ''' so the saved selected index still points at the same length. Example: "250" in mm becomes
    ''' "25" after switching to cm.
    ''' </summary>
    Protected Overrides Sub RefreshMearsureUnits()
        If CurrentMainLinearUnit.Symbol <> locAppMeasureUnit.MainLinearUnit.Symbol Then
            FillConcreteCoverComboBox()
            Dim selectedIndex As Integer
            selectedIndex = cbxBearingSideLength.SelectedIndex
            Dim measureFormat As EVarNameID = EVarNameID.BearingSideLength
            For i As Integer = 0 To cbxBearingSideLength.Items.Count - 1
                cbxBearingSideLength.Items.Insert(i, locAppMeasureUnit.ValueToStringWithFormat(Linear.Convert(CDbl(cbxBearingSideLength.Items(i)), CurrentMainLinearUnit, locAppMeasureUnit.MainLinearUnit), measureFormat))
                cbxBearingSideLength.Items.RemoveAt(i + 1)
            Next
            cbxBearingSideLength.SelectedIndex = selectedIndex
            lblBearingSideLength.TextMeasure = String.Format("[{0}]", locAppMeasureUnit.MainLinearUnit.Symbol)
            selectedIndex = cbxEdgeElementLength.SelectedIndex
            measureFormat = EVarNameID.EdgeElementLenght
            For i As Integer = 0 To cbxEdgeElementLength.Items.Count - 1
                cbxEdgeElementLength.Items.Insert(i, locAppMeasureUnit.ValueToStringWithFormat(Linear.Convert(CDbl(cbxEdgeElementLength.Items(i)), CurrentMainLinearUnit, locAppMeasureUnit.MainLinearUnit), measureFormat))
                cbxEdgeElementLength.Items.RemoveAt(i + 1)
            Next
            cbxEdgeElementLength.SelectedIndex = selectedIndex
            lbEdgeElementLength.TextMeasure = String.Format("[{0}]", locAppMeasureUnit.MainLinearUnit.Symbol)
        End If

        ' The notch and height offset fields are converted on every call; each call receives both
        ' the old and the new unit.
        ControlRefreshLinealUnit(lblNotchStart, txtNotchStart, CurrentMainLinearUnit, locAppMeasureUnit.MainLinearUnit, EVarNameID.NotchStart)
        ControlRefreshLinealUnit(lblNotchEnd, txtNotchEnd, CurrentMainLinearUnit, locAppMeasureUnit.MainLinearUnit, EVarNameID.NotchEnd)
        'bearings
        ControlRefreshLinealUnit(lblHeightOffsetWidthX, txtHeightOffsetWidthX, CurrentMainLinearUnit, locAppMeasureUnit.MainLinearUnit, EVarNameID.HeightOffset)
        ControlRefreshLinealUnit(lblHeightOffsetWidthY, txtHeightOffsetWidthY, CurrentMainLinearUnit, locAppMeasureUnit.MainLinearUnit, EVarNameID.HeightOffset)
        ' Grid columns for offsets and lengths show the slab linear unit. Component width and
        ' concrete cover show the main linear unit.
        XBearingDataGridView.Columns("X_x0").HeaderText = String.Format(My.Resources.InputResources.DeltaB, locAppMeasureUnit.SlabLinearUnit.Symbol)
        XBearingDataGridView.Columns("X_L").HeaderText = String.Format(My.Resources.InputResources.B0, locAppMeasureUnit.SlabLinearUnit.Symbol)
        If ProgramProperties.HeightOffsetAllowed Then
            XBearingDataGridView.Columns("X_ComponentWidth").HeaderText = String.Format("{0} bx [{1}]", My.Resources.InputResources.ComponentWidth, locAppMeasureUnit.MainLinearUnit.Symbol)
        End If
        YBearingDataGridView.Columns("Y_x0").HeaderText = String.Format(My.Resources.InputResources.DeltaL, locAppMeasureUnit.SlabLinearUnit.Symbol)
        YBearingDataGridView.Columns("Y_L").HeaderText = String.Format(My.Resources.InputResources.L0, locAppMeasureUnit.SlabLinearUnit.Symbol)
        If ProgramProperties.HeightOffsetAllowed Then
            YBearingDataGridView.Columns("Y_ComponentWidth").HeaderText = String.Format("{0} bx [{1}]", My.Resources.InputResources.ComponentWidth, locAppMeasureUnit.MainLinearUnit.Symbol)
        End If
        'concrete cover
        Dim mainLinearUnit As MeasurementUnit = locAppMeasureUnit.MainLinearUnit
        Dim mainLinearUnitText As String = mainLinearUnit.Symbol
        ' For units other than cm the header shows both symbols, e.g. "mm (cm)". This matches the
        ' "value (cm value)" items that FillConcreteCoverComboBox builds in that case.
        If Not Object.Equals(mainLinearUnit, Linear.cm) Then
            mainLinearUnitText = String.Format("{0} ({1})", mainLinearUnit.Symbol, Linear.cm.Symbol)
        End If
        XBearingDataGridView.Columns("X_ConcreteCover").HeaderText = String.Format("{0} [{1}]", My.Resources.InputResources.ConcreteCover, mainLinearUnitText)
        YBearingDataGridView.Columns("Y_ConcreteCover").HeaderText = String.Format("{0} [{1}]", My.Resources.InputResources.ConcreteCover, mainLinearUnitText)

        ' The part grids hold x0 and L in the slab unit, so they are refilled only when the slab
        ' unit itself changed.
        If CurrentSlabLinearUnit.Symbol <> locAppMeasureUnit.SlabLinearUnit.Symbol Then
            RefreshBearingPartTable()
        End If
    End Sub

    ''' <summary>
    ''' The X height offset comes from any HitBearingBase and the Y height offset only from a
    ''' HitBearingCase3. OffsetType doubles as the combo index, and the width box is enabled only
    ''' for a nonzero type.
    ''' </summary>
    Private Sub RefreshHeightOffset()
        Dim xBearing = TryCast(m_BearingData, HitBearingBase)
        If xBearing IsNot Nothing Then
            cbxHeightOffsetTypeX.SelectedIndex = xBearing.HeightOffsetParallelToX.OffsetType
            txtHeightOffsetWidthX.Text = locAppMeasureUnit.ValueToStringWithFormat(xBearing.HeightOffsetParallelToX.Width(locAppMeasureUnit.MainLinearUnit), EVarNameID.HeightOffset)
            txtHeightOffsetWidthX.Enabled = CBool(xBearing.HeightOffsetParallelToX.OffsetType)
        End If

        Dim yBearing = TryCast(m_BearingData, HitBearingCase3)
        If yBearing IsNot Nothing Then
            cbxHeightOffsetTypeY.SelectedIndex = yBearing.HeightOffsetParallelToY.OffsetType
            txtHeightOffsetWidthY.Text = locAppMeasureUnit.ValueToStringWithFormat(yBearing.HeightOffsetParallelToY.Width(locAppMeasureUnit.MainLinearUnit), EVarNameID.HeightOffset)
            txtHeightOffsetWidthY.Enabled = CBool(yBearing.HeightOffsetParallelToY.OffsetType)
        End If

        ' The "|| X" and "x" qualifiers are shown only when both casts succeed, to tell the X
        ' fields apart from the Y fields shown next to them.
        If xBearing IsNot Nothing And yBearing IsNot Nothing Then
            lblHeightOffsetX.TextMeasure = "|| X"
            lblHeightOffsetWidthX.TextIndex = "x"
        Else
            lblHeightOffsetX.TextMeasure = String.Empty
            lblHeightOffsetWidthX.TextIndex = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Copies the bearing parts into the X and Y grids, with the row number starting at 1. Rows are
    ''' recreated only when the count differs; otherwise existing rows are overwritten in place. The
    ''' Y grid is emptied for any bearing that is not a HitBearingCase3.
    ''' </summary>
    Private Sub RefreshBearingPartTable()
        If m_BearingData Is Nothing Then Return

        'fill data to BearingPartTable
        Dim allBearingParts As BearingPartList = DirectCast(m_BearingData, HitBearingBase).XBearingParts
        If XBearingDataGridView.Rows.Count <> allBearingParts.Count Then
            XBearingDataGridView.Rows.Clear()
            ' Rows.Add with a count adds that many empty rows and rejects a count below 1, hence
            ' the guard.
            If allBearingParts.Count > 0 Then
                XBearingDataGridView.Rows.Add(allBearingParts.Count)
            End If
        End If
        For i As Integer = 0 To allBearingParts.Count - 1
            Dim bPart As IBearingPart = allBearingParts(i)
            XBearingDataGridView.Rows(i).Cells("X_Nr").Value = i + 1
            XBearingDataGridView.Rows(i).Cells("X_x0").Value = locAppMeasureUnit.ValueToStringWithFormat(bPart.x0(locAppMeasureUnit.SlabLinearUnit), EVarNameID.BearingPartX0)
            XBearingDataGridView.Rows(i).Cells("X_L").Value = locAppMeasureUnit.ValueToStringWithFormat(bPart.l(locAppMeasureUnit.SlabLinearUnit), EVarNameID.BearingPartLength)
            XBearingDataGridView.Rows(i).Cells("X_SupportType").Value = bPart.Support.ToString()
            If ProgramProperties.HeightOffsetAllowed Then
                XBearingDataGridView.Rows(i).Cells("X_HeightOffset").Value = bPart.HeightOffsetType.ToString()
                XBearingDataGridView.Rows(i).Cells("X_ComponentWidth").Value = locAppMeasureUnit.ValueToStringWithFormat(bPart.HeightOffsetWidth(locAppMeasureUnit.MainLinearUnit), EVarNameID.HeightOffset)
            End If
        Next
        If Not TypeOf (m_BearingData) Is HitBearingCase3 Then
            YBearingDataGridView.Rows.Clear()
            Return
        End If

        allBearingParts = (CType(m_BearingData, HitBearingCase3)).YBearingParts
        If YBearingDataGridView.Rows.Count <> allBearingParts.Count Then
            YBearingDataGridView.Rows.Clear()
            If allBearingParts.Count > 0 Then
                YBearingDataGridView.Rows.Add(allBearingParts.Count)
            End If
        End If
        For i As Integer = 0 To allBearingParts.Count - 1
            Dim bPart As IBearingPart = allBearingParts(i)
            YBearingDataGridView.Rows(i).Cells("Y_Nr").Value = i + 1
            YBearingDataGridView.Rows(i).Cells("Y_x0").Value = locAppMeasureUnit.ValueToStringWithFormat(bPart.x0(locAppMeasureUnit.SlabLinearUnit), EVarNameID.BearingPartX0)
            YBearingDataGridView.Rows(i).Cells("Y_L").Value = locAppMeasureUnit.ValueToStringWithFormat(bPart.l(locAppMeasureUnit.SlabLinearUnit), EVarNameID.BearingPartLength)
            ' The Y support value is assigned only if the column still lists it. After
            ' setBearingSupportTypeComboBox has removed Unsupported, that value is skipped and the
            ' cell keeps its previous value.
            If Y_SupportType.Items.Contains(bPart.Support.ToString()) Then
                YBearingDataGridView.Rows(i).Cells("Y_SupportType").Value = bPart.Support.ToString()
            End If
            If ProgramProperties.HeightOffsetAllowed Then
                YBearingDataGridView.Rows(i).Cells("Y_HeightOffset").Value = bPart.HeightOffsetType.ToString()
                YBearingDataGridView.Rows(i).Cells("Y_ComponentWidth").Value = locAppMeasureUnit.ValueToStringWithFormat(bPart.HeightOffsetWidth(locAppMeasureUnit.MainLinearUnit), EVarNameID.HeightOffset)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The design code is fetched from the application service. In cm the covers are listed as they
    ''' are. In any other unit, each item shows the converted value, padded, followed by the cm
    ''' value in brackets. The list must not be empty there, because Max throws on an empty
    ''' sequence.
    ''' </summary>
    Private Sub FillConcreteCoverComboBox()
        X_ConcreteCover.Items.Clear()
        Y_ConcreteCover.Items.Clear()
        ' ---- here we fetch the design code
        Dim currentDesignCode As DesignCode = DirectCast(DirectCast(DirectCast(HIT.Services.ApplicationServices.GetInstance(), IApplicationServices).GetService(GetType(SellaVia.Common.IDesignCodeService)), SellaVia.Common.IDesignCodeService).Code, DesignCode)
        If locAppMeasureUnit.MainLinearUnit.Symbol = Linear.cm.Symbol Then
            For i As Integer = 0 To currentDesignCode.ConcreteCovers.Count - 1
                X_ConcreteCover.Items.Add(locAppMeasureUnit.ValueToStringWithFormat(currentDesignCode.ConcreteCovers(i).Value(locAppMeasureUnit.MainLinearUnit), EVarNameID.ConcreteCover))
                Y_ConcreteCover.Items.Add(locAppMeasureUnit.ValueToStringWithFormat(currentDesignCode.ConcreteCovers(i).Value(locAppMeasureUnit.MainLinearUnit), EVarNameID.ConcreteCover))
            Next
        Else
            Dim strVal As String
            Dim cm As Double
            Dim cmStr As String

            Dim lst = New List(Of Tuple(Of String, String))
            For i As Integer = 0 To currentDesignCode.ConcreteCovers.Count - 1
                strVal = locAppMeasureUnit.ValueToStringWithFormat(
                    Linear.Convert(currentDesignCode.ConcreteCovers(i).Value(Linear.cm), Linear.cm, locAppMeasureUnit.MainLinearUnit),
                    EVarNameID.ConcreteCover)

                cm = currentDesignCode.ConcreteCovers(i).Value(Linear.cm)
                cmStr = cm.ToString()

                lst.Add(New Tuple(Of String, String)(strVal, cmStr))
            Next

            Dim maxLength As Integer = lst.Max(Function(t) t.Item1.Length)

            For Each elem In lst

                ' Each character a value is shorter than the longest adds two spaces on the left,
                ' and two more spaces always follow. Example with "20" and "5" (maxLength 2): "5"
                ' gets leftPad 3 giving "  5" and rightPad 5 giving "  5  ", while "20" becomes
                ' "20  ".
                Dim leftPad As Integer = elem.Item1.Length + (maxLength - elem.Item1.Length) * 2
                Dim rightPad As Integer = leftPad + 2

                X_ConcreteCover.Items.Add(String.Format("{0} ({1})", elem.Item1.PadLeft(leftPad).PadRight(rightPad), elem.Item2))
                Y_ConcreteCover.Items.Add(String.Format("{0} ({1})", elem.Item1.PadLeft(leftPad).PadRight(rightPad), elem.Item2))
            Next
        End If

        ' Items must exist before values can be chosen, so selection comes last.
        ' SetConcreteCoverComboBoxValues also expects the grid rows to be in place already.
        SetConcreteCoverComboBoxValues()
    End Sub

    ''' <summary>
    ''' For each X and Y part, the position of the matching design code cover is used as the index
    ''' into the row's cover cell items. This depends on the items being built in the design code's
    ''' order, as FillConcreteCoverComboBox does.
    ''' </summary>
    Private Sub SetConcreteCoverComboBoxValues()
        Dim currentDesignCode As DesignCode = DirectCast(DirectCast(DirectCast(HIT.Services.ApplicationServices.GetInstance(), IApplicationServices).GetService(GetType(SellaVia.Common.IDesignCodeService)), SellaVia.Common.IDesignCodeService).Code, DesignCode)
        'fill data to BearingPartTable
        Dim bearing As HitBearingBase = TryCast(m_BearingData, HitBearingBase)
        If bearing IsNot Nothing Then
            For j As Integer = 0 To bearing.XBearingParts.Count - 1
                Dim currentBearing As IBearingPart = bearing.XBearingParts(j)
                ' Covers are matched by exact equality in mm. If no cover matches, FirstOrDefault
                ' yields Nothing, IndexOf gives -1 and the item lookup fails, so every part's
                ' cover must be one of the design code's covers.
                Dim index As Integer = currentDesignCode.ConcreteCovers.IndexOf(currentDesignCode.ConcreteCovers.FirstOrDefault(Function(c) c(Linear.mm) = currentBearing.ConcreteCover(Linear.mm)))
                Dim props As Integer = XBearingDataGridView.Columns.IndexOf(X_ConcreteCover)
                With DirectCast(XBearingDataGridView.Rows(j).Cells(props), DataGridViewComboBoxCell)
                    .Value = .Items(index)
                End With
            Next
        End If
        Dim yBearing As HitBearingCase3 = TryCast(m_BearingData, HitBearingCase3)
        If yBearing IsNot Nothing Then
            For j As Integer = 0 To yBearing.YBearingParts.Count - 1
                Dim currentBearing As IBearingPart = yBearing.YBearingParts(j)
                Dim index As Integer = currentDesignCode.ConcreteCovers.IndexOf(currentDesignCode.ConcreteCovers.FirstOrDefault(Function(c) c(Linear.mm) = currentBearing.ConcreteCover(Linear.mm)))
                Dim props As Integer = YBearingDataGridView.Columns.IndexOf(Y_ConcreteCover)
                With DirectCast(YBearingDataGridView.Rows(j).Cells(props), DataGridViewComboBoxCell)
                    .Value = .Items(index)
                End With
            Next
        End If
    End Sub

End Class
