' Event handlers of the bearing view pass user edits from the X and Y bearing-part grids, check
' boxes, combo boxes and text boxes into m_BearingData. Each handler casts m_BearingData to the
' bearing case its control belongs to: HitBearingBase for X data and Case3 to Case6 for the
' others. Each grid row maps by index to the part at the same position in XBearingParts or
' YBearingParts, so adding, deleting and wizard edits must keep the two in step. Write-back
' happens only while an edit flag is set, which CellEndEdit clears. A shared KeyPress handler
' filters numeric typing, and the continue button on the last tab starts the calculation service.
Option Explicit On
Option Strict On

Imports SellaVia
Imports SellaVia.Common
Imports SellaVia.Measurement
Imports HIT.Contract
Imports HIT.Project
Imports HIT.Services

Partial Public Class frmBearing
    Inherits HIT.Windows.frmViewBase
    Implements SellaVia.Common.IView

    ''' <summary>
    ''' Writes the edited X-grid cell back to the part at the same row index, but only while
    ''' XBearingCellBeginEdit is set. Lengths are written in the slab unit and the component width
    ''' in the main unit. Cells read from CurrentCell, so the validated cell is taken to be the
    ''' current one.
    ''' </summary>
    Private Sub XBearingDataGridView_CellValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles XBearingDataGridView.CellValidated
        If Me.XBearingCellBeginEdit Then
            Dim _Model As HitPosition = DirectCast(ViewController.Model, HitPosition)

            Dim part As IBearingPart = DirectCast(m_BearingData, HitBearingBase).XBearingParts(e.RowIndex)
            Select Case XBearingDataGridView.Columns(e.ColumnIndex).Name
                Case "X_x0"
                    part.x0(locAppMeasureUnit.SlabLinearUnit) = CDbl(Me.XBearingDataGridView.CurrentCell.Value)
                Case "X_L"
                    ' In inch mode the length is snapped to a 250 mm grid when it lies close to a
                    ' multiple. For example, 39.5 in is 1003.3 mm, the remainder is 3.3, which is
                    ' at most 25.401, so it becomes floor(4.013)*250 = 1000 mm. Likewise 39 in is
                    ' 990.6 mm, the remainder 240.6 is at least 224.599, so it becomes (3+1)*250 =
                    ' 1000 mm.
                    Select Case locAppMeasureUnit.SlabLinearUnit.Name
                        Case Measurement.Linear.Inch.Name
                            Dim Value As Double = Measurement.Linear.Convert(CDbl(Me.XBearingDataGridView.CurrentCell.Value), Measurement.Linear.Inch, Measurement.Linear.mm)
                            Dim d As Double = Value Mod 250.0
                            If d >= 224.599 Then
                                Value = (System.Math.Floor(Value / 250.0) + 1) * 250.0
                                part.l(Linear.mm) = Value
                                ' Snapped values are stored in mm and then shown again in the slab
                                ' unit, so the cell displays the rounded length rather than what
                                ' was typed.
                                Me.XBearingDataGridView.CurrentCell.Value = Me.locAppMeasureUnit.ValueToStringWithFormat(part.l(locAppMeasureUnit.SlabLinearUnit), EVarNameID.Y_l_Offset)
                            ElseIf d <= 25.401 Then
                                Value = System.Math.Floor(Value / 250.0) * 250.0
                                part.l(Linear.mm) = Value
                                Me.XBearingDataGridView.CurrentCell.Value = Me.locAppMeasureUnit.ValueToStringWithFormat(part.l(locAppMeasureUnit.SlabLinearUnit), EVarNameID.Y_l_Offset)
                            Else
                                ' Remainders between the two limits are kept exactly as entered,
                                ' in the slab unit.
                                part.l(locAppMeasureUnit.SlabLinearUnit) = CDbl(Me.XBearingDataGridView.CurrentCell.Value)
                            End If
                        ' Units other than inch store the typed length without any snapping.
                        Case Else
                            part.l(locAppMeasureUnit.SlabLinearUnit) = CDbl(Me.XBearingDataGridView.CurrentCell.Value)
                    End Select

                Case "X_SupportType"
                    ' The cell text is parsed into the enum, so the combo column items must match
                    ' the enum names.
                    part.Support = HelpFunction.ParseEnum(Of SupportType)(XBearingDataGridView.CurrentCell.Value.ToString)
                Case "X_HeightOffset"
                    part.HeightOffsetType = HelpFunction.ParseEnum(Of HeightOffsetType)(XBearingDataGridView.CurrentCell.Value.ToString)
                Case "X_ComponentWidth"
                    part.HeightOffsetWidth(locAppMeasureUnit.MainLinearUnit) = CDbl(Me.XBearingDataGridView.CurrentCell.Value)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Clearing the flag stops later programmatic validations, such as focus moves, from writing
    ''' cell values back into the parts.
    ''' </summary>
    Private Sub XBearingDataGridView_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles XBearingDataGridView.CellEndEdit
        Me.XBearingCellBeginEdit = False
    End Sub

    ''' <summary>
    ''' The grid reuses one editing control for many cells. The TextBox KeyPress filter is therefore
    ''' attached only once, guarded by EditingControlX.
    ''' </summary>
    Private Sub XBearingDataGridView_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles XBearingDataGridView.EditingControlShowing
        If TypeOf e.Control Is TextBox Then
            If EditingControlX Is Nothing Then
                EditingControlX = DirectCast(e.Control, TextBox)
                AddHandler EditingControlX.KeyPress, New KeyPressEventHandler(AddressOf EditingControl_KeyPress)
            End If

        ElseIf TypeOf e.Control Is ComboBox Then
            Dim control As ComboBox = TryCast(e.Control, ComboBox)
            If Not control Is Nothing Then
                ' Removing before adding keeps exactly one subscription on the reused combo
                ' editing control, however many times editing starts.
                RemoveHandler control.SelectedIndexChanged, AddressOf XBearingDataGridViewComboBox_SelectedIndexChanged
                AddHandler control.SelectedIndexChanged, AddressOf XBearingDataGridViewComboBox_SelectedIndexChanged
            End If
        End If
    End Sub


    ''' <summary>
    ''' Reacts to a choice in a grid combo box. It works out the column after the current one,
    ''' clamped to the last column. With 7 columns and the current column at 6, colindex 7 is
    ''' clamped to 6.
    ''' </summary>
    Private Sub XBearingDataGridViewComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim comboBox As ComboBox = DirectCast(sender, ComboBox)
        ' Hidden combo controls still raise events while the grid sets them up or tears them down,
        ' and those events are ignored.
        If Not comboBox.Visible Then
            Exit Sub
        End If

        If XBearingDataGridView.CurrentCell Is Nothing Then
            Exit Sub
        End If

        Dim colindex As Integer = XBearingDataGridView.CurrentCell.ColumnIndex + 1
        If colindex >= XBearingDataGridView.ColumnCount Then
            colindex = XBearingDataGridView.ColumnCount - 1
        End If

        If TypeOf comboBox Is DataGridViewComboBoxEditingControl Then
            Dim row As Integer = XBearingDataGridView.CurrentCell.RowIndex
            Dim bParts As BearingPartList = DirectCast(m_BearingData, HitBearingBase).XBearingParts
            Dim dgwTextBox As DataGridViewComboBoxEditingControl = DirectCast(comboBox, DataGridViewComboBoxEditingControl)

            ' The concrete cover is applied only when the column after the current cell is
            ' X_ConcreteCover. The selected index is handed on, not the displayed text.
            If colindex = XBearingDataGridView.Columns.IndexOf(X_ConcreteCover) Then
                Me.OnConcreteCoverSelectionChanged(bParts, row, dgwTextBox.SelectedIndex)
            End If
        Else
            ' For combo boxes that are not grid editing controls, the current cell moves one
            ' column to the right.
            Dim row As Integer = Me.XBearingDataGridView.CurrentCell.RowIndex
            Me.XBearingDataGridView.CurrentCell = Me.XBearingDataGridView(colindex, row)
        End If
    End Sub


    ''' <summary>
    ''' Creates a default part and shows it as a new row. The row number is RowCount+1, and the
    ''' columns follow the grid order: Nr, x0, l, support, height offset and component width.
    ''' </summary>
    Private Sub YAddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YAddButton.Click
        Dim part As New BearingPart()
        Dim defaultSupport As SupportType = GetDefaultSupportType()
        ' The default support type is used only when the support column offers it. Otherwise the
        ' first listed item is parsed, which needs at least one item in the list.
        If Y_SupportType.Items.Contains(defaultSupport.ToString()) Then
            part.Support = defaultSupport
        Else
            part.Support = HelpFunction.ParseEnum(Of SupportType)(Y_SupportType.Items(0).ToString())
        End If

        Me.YBearingDataGridView.Rows.Add(New Object() {(Me.YBearingDataGridView.RowCount + 1).ToString(),
                                                                               locAppMeasureUnit.ValueToStringWithFormat(part.x0(CurrentSlabLinearUnit), HIT.Contract.EVarNameID.Y_x0_Offset),
                                                                               locAppMeasureUnit.ValueToStringWithFormat(part.l(CurrentSlabLinearUnit), HIT.Contract.EVarNameID.Y_l_Offset),
                                                                               part.Support.ToString(),
                                                                               part.HeightOffsetType.ToString(),
                                                                              locAppMeasureUnit.ValueToStringWithFormat(part.HeightOffsetWidth(CurrentMainLinearUnit), HIT.Contract.EVarNameID.Y_ComponentWidth_Offset)
                                                                               })

        ' The part is appended after the row so that grid row n and YBearingParts(n) refer to the
        ' same part. This needs m_BearingData to be a HitBearingCase3.
        DirectCast(m_BearingData, HitBearingCase3).YBearingParts.Add(part)
    End Sub

    ''' <summary>
    ''' Deletes every row that has at least one selected cell, after the user confirms. The default
    ''' button is No.
    ''' </summary>
    Private Sub YDelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YDelButton.Click
        If Me.YBearingDataGridView.CurrentRow Is Nothing Then
            Exit Sub
        End If
        If System.Windows.Forms.MessageBox.Show(My.Resources.InputResources.WouldYouLikeToDeleteTheMarkedSupports,
                                                My.Resources.InputResources.Delete,
                                                System.Windows.Forms.MessageBoxButtons.YesNo,
                                                System.Windows.Forms.MessageBoxIcon.Question,
                                                System.Windows.Forms.MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then


            ' The view controller is disabled while rows and parts are removed, and it is enabled
            ' again on both exits.
            Me.ViewController.Enabled = False

            Dim delRows As System.Windows.Forms.DataGridViewSelectedCellCollection = Me.YBearingDataGridView.SelectedCells
            If delRows.Count = 0 Then
                Me.ViewController.Enabled = True
                Exit Sub
            End If

            'Remove selcted rows
            Dim lstIndex As New List(Of Integer)
            ' Several selected cells can lie in one row, so row indices are collected without
            ' duplicates.
            For i As Integer = 0 To delRows.Count - 1
                If Not lstIndex.Contains(delRows(i).RowIndex) Then
                    lstIndex.Add(delRows(i).RowIndex)
                End If
            Next
            lstIndex.Sort()

            ' Removing from the highest index down keeps the lower indices valid. The grid row and
            ' the part list entry are removed together to keep them aligned.
            For index As Integer = lstIndex.Count - 1 To 0 Step -1
                Me.YBearingDataGridView.Rows.RemoveAt(lstIndex(index))
                DirectCast(m_BearingData, HitBearingCase3).YBearingParts.RemoveAt(lstIndex(index))
            Next

            'Rearrange Nr column
            Dim differenceIndex As Integer = lstIndex(0)
            For iX As Integer = differenceIndex To YBearingDataGridView.Rows.Count - 1
                Me.YBearingDataGridView.Rows(iX).Cells("Y_Nr").Value = iX + 1
            Next


            Me.ViewController.Enabled = True
            Me.ViewController.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Marks that the user has started an edit. The Validating and Validated handlers act only
    ''' while this flag is set.
    ''' </summary>
    Private Sub YBearingDataGridView_CellBeginEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles YBearingDataGridView.CellBeginEdit
        Me.YBearingCellBeginEdit = True
    End Sub

    ''' <summary>
    ''' Blocks leaving a numeric cell until its text parses as a Double. The support, height offset
    ''' and concrete cover combo columns are not checked.
    ''' </summary>
    Private Sub YBearingDataGridView_CellValidating(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles YBearingDataGridView.CellValidating
        Dim dColName As String = Me.YBearingDataGridView.Columns(e.ColumnIndex).Name
        If Me.YBearingCellBeginEdit And dColName <> "Y_SupportType" And dColName <> "Y_HeightOffset" And dColName <> "Y_ConcreteCover" Then
            Dim value As Double
            e.Cancel = Not Double.TryParse(e.FormattedValue.ToString(), value)
        End If
    End Sub

    ''' <summary>
    ''' Writes the edited Y-grid cell into the part at the same row index. This happens only during
    ''' a user edit and only when the bearing data is Case3.
    ''' </summary>
    Private Sub YBearingDataGridView_CellValidated(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles YBearingDataGridView.CellValidated
        If Me.YBearingCellBeginEdit And TypeOf m_BearingData Is HitBearingCase3 Then
            Dim part As IBearingPart = DirectCast(m_BearingData, HitBearingCase3).YBearingParts(e.RowIndex)

            Select Case YBearingDataGridView.Columns(e.ColumnIndex).Name
                Case "Y_x0"
                    part.x0(locAppMeasureUnit.SlabLinearUnit) = CDbl(Me.YBearingDataGridView.CurrentCell.Value)
                Case "Y_L"
                    part.l(locAppMeasureUnit.SlabLinearUnit) = CDbl(Me.YBearingDataGridView.CurrentCell.Value)
                Case "Y_SupportType"
                    part.Support = HelpFunction.ParseEnum(Of SupportType)(YBearingDataGridView.CurrentCell.Value.ToString)
                Case "Y_HeightOffset"
                    part.HeightOffsetType = HelpFunction.ParseEnum(Of HeightOffsetType)(YBearingDataGridView.CurrentCell.Value.ToString)
                Case "Y_ComponentWidth"
                    part.HeightOffsetWidth(locAppMeasureUnit.MainLinearUnit) = CDbl(Me.YBearingDataGridView.CurrentCell.Value)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Ends the edit window opened by CellBeginEdit, so that later validations do not write to the
    ''' parts.
    ''' </summary>
    Private Sub YBearingDataGridView_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles YBearingDataGridView.CellEndEdit
        YBearingCellBeginEdit = False
    End Sub

    ''' <summary>
    ''' Same pattern as the X grid: one KeyPress hook on the shared TextBox, and one deduplicated
    ''' SelectedIndexChanged hook on the combo control.
    ''' </summary>
    Private Sub YBearingDataGridView_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles YBearingDataGridView.EditingControlShowing
        If TypeOf e.Control Is TextBox Then
            If EditingControlY Is Nothing Then
                EditingControlY = DirectCast(e.Control, TextBox)
                AddHandler EditingControlY.KeyPress, New KeyPressEventHandler(AddressOf EditingControl_KeyPress)
            End If

        ElseIf TypeOf e.Control Is ComboBox Then
            Dim control As ComboBox = TryCast(e.Control, ComboBox)
            If Not control Is Nothing Then
                RemoveHandler control.SelectedIndexChanged, AddressOf YBearingDataGridViewComboBox_SelectedIndexChanged
                AddHandler control.SelectedIndexChanged, AddressOf YBearingDataGridViewComboBox_SelectedIndexChanged
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirror of the X-grid combo handler, working on YBearingParts and the Y_ConcreteCover column.
    ''' It needs m_BearingData to be HitBearingCase3 whenever a grid editing control raises it.
    ''' </summary>
    Private Sub YBearingDataGridViewComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim comboBox As ComboBox = DirectCast(sender, ComboBox)
        If Not comboBox.Visible Then
            Exit Sub
        End If

        If YBearingDataGridView.CurrentCell Is Nothing Then
            Exit Sub
        End If

        Dim colindex As Integer = YBearingDataGridView.CurrentCell.ColumnIndex + 1
        If colindex >= YBearingDataGridView.ColumnCount Then
            colindex = YBearingDataGridView.ColumnCount - 1
        End If

        If TypeOf comboBox Is DataGridViewComboBoxEditingControl Then
            Dim row As Integer = YBearingDataGridView.CurrentCell.RowIndex
            Dim bParts As BearingPartList = DirectCast(m_BearingData, HitBearingCase3).YBearingParts
            Dim dgwTextBox As DataGridViewComboBoxEditingControl = DirectCast(comboBox, DataGridViewComboBoxEditingControl)

            If colindex = YBearingDataGridView.Columns.IndexOf(Y_ConcreteCover) Then
                OnConcreteCoverSelectionChanged(bParts, row, dgwTextBox.SelectedIndex)
            End If
        Else
            Dim row As Integer = Me.YBearingDataGridView.CurrentCell.RowIndex
            Me.YBearingDataGridView.CurrentCell = Me.YBearingDataGridView(colindex, row)
        End If
    End Sub

    ''' <summary>
    ''' Each check box writes straight into its case object. The direct cast requires m_BearingData
    ''' to be the matching case type whenever the box changes.
    ''' </summary>
    Private Sub CornerPointSupportCase4CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CornerPointSupportCase4CheckBox.CheckedChanged
        DirectCast(m_BearingData, HitBearingCase4).CornerPointSupport = Me.CornerPointSupportCase4CheckBox.Checked
    End Sub

    Private Sub CornerPointSupportCase5CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CornerPointSupportCase5CheckBox.CheckedChanged
        DirectCast(m_BearingData, HitBearingCase5).CornerPointSupport = Me.CornerPointSupportCase5CheckBox.Checked
    End Sub

    Private Sub LeftPointSupportCase5CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LeftPointSupportCase5CheckBox.CheckedChanged
        DirectCast(m_BearingData, HitBearingCase5).LeftPointSupport = Me.LeftPointSupportCase5CheckBox.Checked
    End Sub

    Private Sub RightPointSupportCase5CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RightPointSupportCase5CheckBox.CheckedChanged
        DirectCast(m_BearingData, HitBearingCase5).RightPointSupport = Me.RightPointSupportCase5CheckBox.Checked
    End Sub

    ''' <summary>
    ''' Both radio buttons set the same PointSupport flag, one directly and one inverted, so either
    ''' event leaves it consistent.
    ''' </summary>
    Private Sub PointSupportCase6RadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PointSupportCase6RadioButton.CheckedChanged
        DirectCast(m_BearingData, HitBearingCase6).PointSupport = Me.PointSupportCase6RadioButton.Checked
    End Sub

    Private Sub LineSupportCase6RadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LineSupportCase6RadioButton.CheckedChanged
        DirectCast(m_BearingData, HitBearingCase6).PointSupport = Not Me.LineSupportCase6RadioButton.Checked
    End Sub

    ''' <summary>
    ''' Passes the available X length to the wizard, which edits XBearingParts in place. For Case5
    ''' the corner length and 8 cm are subtracted: B = 500 cm and Lkx = 100 cm give 392 cm.
    ''' </summary>
    Private Sub XWizButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XWizButton.Click
        Dim model As HitPosition = DirectCast(ViewController.Model, HitPosition)
        Dim geom As Case2SlabGeometrie = DirectCast(model.Geometry.GetComponent(Of CaseSlabGeomerie)(), Case2SlabGeometrie)
        Dim Lx As Double = 0.0
        ' The comparison is by exact runtime type, so only Case5SlabGeometrie itself takes the
        ' reduced length.
        If geom.GetType() Is GetType(Case5SlabGeometrie) Then
            Dim geom2 As Case5SlabGeometrie = DirectCast(geom, Case5SlabGeometrie)
            Lx = geom2.B(CurrentSlabLinearUnit) - geom2.Lkx(CurrentSlabLinearUnit) - Measurement.Linear.Convert(8.0, Measurement.Linear.cm, CurrentSlabLinearUnit)
        Else
            Lx = geom.B(CurrentSlabLinearUnit)
        End If


        Dim BearingWizard As New frmBearingWizard()

        ' The grid is rebuilt from the part lists only on OK, because the wizard changes the list
        ' rather than the rows.
        If (BearingWizard.Display(Lx, CType(m_BearingData, HitBearingBase).XBearingParts, GetDefaultSupportType())) = System.Windows.Forms.DialogResult.OK Then
            RefreshBearingPartTable()
        End If
    End Sub

    ''' <summary>
    ''' Same as the X wizard, using L, Lky and YBearingParts, which needs m_BearingData to be a
    ''' HitBearingCase3.
    ''' </summary>
    Private Sub YWizButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YWizButton.Click
        Dim model As HitPosition = CType(ViewController.Model, HitPosition)
        Dim geom As Case2SlabGeometrie = DirectCast(model.Geometry.GetComponent(Of CaseSlabGeomerie)(), Case2SlabGeometrie)
        Dim Ly As Double = 0.0
        If geom.GetType() Is GetType(Case5SlabGeometrie) Then
            Dim geom2 As Case5SlabGeometrie = DirectCast(geom, Case5SlabGeometrie)
            Ly = geom2.L(CurrentSlabLinearUnit) - geom2.Lky(CurrentSlabLinearUnit) - Measurement.Linear.Convert(8.0, Measurement.Linear.cm, CurrentSlabLinearUnit)
        Else
            Ly = geom.L(CurrentSlabLinearUnit)
        End If

        Dim bearingWizard As New frmBearingWizard()

        If (bearingWizard.Display(Ly, CType(m_BearingData, HitBearingCase3).YBearingParts, GetDefaultSupportType())) = System.Windows.Forms.DialogResult.OK Then
            Me.RefreshBearingPartTable()
        End If
    End Sub

    ''' <summary>
    ''' Moves to the previous tab of the TabControl that hosts the bearing page, stopping at the
    ''' first tab.
    ''' </summary>
    Private Sub BearingBackButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BearingBackButton.Click
        Dim tp = CType(BearingTabPage.Parent, TabControl)

        If tp.SelectedIndex > 0 Then
            tp.SelectedIndex -= 1
        End If
    End Sub

    ''' <summary>
    ''' Moves to the next tab, or starts the calculation service when already on the last tab.
    ''' </summary>
    Private Sub BearingContinueButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BearingContinueButton.Click
        Dim tp = CType(BearingTabPage.Parent, TabControl)

        If tp.SelectedIndex < tp.TabCount - 1 Then
            tp.SelectedIndex += 1
        Else
            ' The button is repainted immediately so that it looks released before the calculation
            ' runs.
            CType(sender, Button).Refresh()
            With CType(ApplicationServices.GetInstance().GetService(GetType(ICalculation)), ICalculation)
                .Start()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Shared KeyPress filter for grid text editors. The separator is read again on each key, so a
    ''' change in the current culture takes effect at once.
    ''' </summary>
    Private Sub EditingControl_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        'Ziffertrennzeichen ABFRAGEN'
        Me.NumberDecimalSeparator = CChar(System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator)

        'Sonderbehandlung der "," beim NumPad'
        Select Case Asc(e.KeyChar)
            ' Comma and period are both turned into the culture's decimal separator, so either
            ' numpad key types the right one.
            Case 44, 46
                If Not e.KeyChar.Equals(Me.NumberDecimalSeparator) Then
                    e.KeyChar = Me.NumberDecimalSeparator
                End If
            Case Else
                'KeyPress Ereignis wird NICHT ausgelöst, wenn nicht numerischer Wert getätigt wird'
                Dim result As Double
                ' A key is accepted if the current text with the key appended at the end parses as
                ' a Double, or if it is minus or backspace. For example, "12" plus "a" gives
                ' "12a", which fails, so the key is suppressed. The check ignores the caret
                ' position and any selection.
                e.Handled = Not (Double.TryParse(CType(sender, TextBox).Text + e.KeyChar, result) Or (e.KeyChar = CChar("-")) Or (e.KeyChar = ControlChars.Back))
        End Select
    End Sub

    ''' <summary>
    ''' The side length is stored in the main unit, and only when the combo text is numeric and the
    ''' data is Case3. Otherwise the change is ignored.
    ''' </summary>
    Private Sub cbxBearingSideLength_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxBearingSideLength.SelectedIndexChanged
        Dim newDepth As Double = 0.0
        If Double.TryParse(cbxBearingSideLength.Text, newDepth) Then
            Dim bearingData = TryCast(m_BearingData, HitBearingCase3)
            If Not bearingData Is Nothing Then
                bearingData.BearingSideLength(locAppMeasureUnit.MainLinearUnit) = newDepth
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same rule for the edge element length, which applies only to Case5 data.
    ''' </summary>
    Private Sub cbxEdgeElementLength_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxEdgeElementLength.SelectedIndexChanged
        Dim newDepth As Double = 0.0
        If Double.TryParse(cbxEdgeElementLength.Text, newDepth) Then
            Dim bearingData = TryCast(m_BearingData, HitBearingCase5)
            If Not bearingData Is Nothing Then
                bearingData.EdgeElementLength(locAppMeasureUnit.MainLinearUnit) = newDepth
            End If
        End If
    End Sub

    ''' <summary>
    ''' Notch start and end are read from the text box in the main linear unit after validation.
    ''' </summary>
    Private Sub txtNotchStart_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNotchStart.Validated
        If TypeOf m_BearingData Is HitBearingBase Then
            DirectCast(m_BearingData, HitBearingBase).NotchStart(locAppMeasureUnit.MainLinearUnit) = CDbl(txtNotchStart.Text)
        End If
    End Sub


    Private Sub txtNotchEnd_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNotchEnd.Validated
        If TypeOf m_BearingData Is HitBearingBase Then
            DirectCast(m_BearingData, HitBearingBase).NotchEnd(locAppMeasureUnit.MainLinearUnit) = CDbl(txtNotchEnd.Text)
        End If
    End Sub

    ''' <summary>
    ''' The selected index is cast directly to HeightOffsetType, so the combo item order must match
    ''' the enum values. The width box is enabled unless the type is None.
    ''' </summary>
    Private Sub cbxHeightOffsetTypeX_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxHeightOffsetTypeX.SelectedIndexChanged
        Dim myBearing As HitBearingBase

        myBearing = TryCast(m_BearingData, HitBearingBase)
        If Not myBearing Is Nothing Then
            myBearing.HeightOffsetParallelToX.OffsetType = CType(cbxHeightOffsetTypeX.SelectedIndex, HeightOffsetType)
            txtHeightOffsetWidthX.Enabled = (myBearing.HeightOffsetParallelToX.OffsetType <> HeightOffsetType.None)
        End If

    End Sub
    ''' <summary>
    ''' Y counterpart, which only has an effect when the data is Case3.
    ''' </summary>
    Private Sub cbxHeightOffsetTypeY_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxHeightOffsetTypeY.SelectedIndexChanged
        Dim myBearing As HitBearingCase3

        myBearing = TryCast(m_BearingData, HitBearingCase3)
        If Not myBearing Is Nothing Then
            myBearing.HeightOffsetParallelToY.OffsetType = CType(cbxHeightOffsetTypeY.SelectedIndex, HeightOffsetType)
            txtHeightOffsetWidthY.Enabled = (myBearing.HeightOffsetParallelToY.OffsetType <> HeightOffsetType.None)
        End If
    End Sub

    ''' <summary>
    ''' The width is taken from the control's Value and interpreted in the main linear unit.
    ''' </summary>
    Private Sub txtHeightOffsetWidthX_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHeightOffsetWidthX.Validated
        Dim myBearing As HitBearingBase

        myBearing = TryCast(m_BearingData, HitBearingBase)
        If Not myBearing Is Nothing Then
            myBearing.HeightOffsetParallelToX.Width(locAppMeasureUnit.MainLinearUnit) = txtHeightOffsetWidthX.Value
        End If
    End Sub

    Private Sub txtHeightOffsetWidthY_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHeightOffsetWidthY.Validated
        Dim myBearing As HitBearingCase3

        myBearing = TryCast(m_BearingData, HitBearingCase3)
        If Not myBearing Is Nothing Then
            myBearing.HeightOffsetParallelToY.Width(locAppMeasureUnit.MainLinearUnit) = txtHeightOffsetWidthY.Value
        End If
    End Sub

    ''' <summary>
    ''' Sets a part's concrete cover from the design code's list of covers, by position, stored in
    ''' mm. A part index or cover index at or past the end of its list changes nothing.
    ''' </summary>
    Private Sub OnConcreteCoverSelectionChanged(ByVal parts As BearingPartList, ByVal partIndex As Integer, ByVal concreteCoverIndex As Integer)
        If partIndex < parts.Count Then
            Dim part As IBearingPart = parts(partIndex)
            ' The cover list comes from the current design code service, so the combo items must
            ' follow the order of code.ConcreteCovers.
            Dim code As DesignCode = CType(CType(ApplicationServices.GetInstance().GetService(GetType(IDesignCodeService)), IDesignCodeService).Code, DesignCode)
            If concreteCoverIndex < code.ConcreteCovers.Count Then
                part.ConcreteCover(Linear.mm) = code.ConcreteCovers(CInt(concreteCoverIndex)).Value(Linear.mm)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns BearingPanel after loading the view from the first list entry of type T. It returns
    ''' Nothing for a null list or when no entry matches. A matching entry must also be a
    ''' HitBearingBase, or the cast throws.
    ''' </summary>
    Public Function GetPanel(Of T)(ByVal CompList As System.Collections.Generic.List(Of IBearingData)) As System.Windows.Forms.Panel
        If CompList Is Nothing Then
            Return Nothing
        End If
        For i As Integer = 0 To CompList.Count - 1
            If TypeOf CompList(i) Is T Then
                SetView(DirectCast(CompList(i), HitBearingBase))
                Return BearingPanel
            End If
        Next
        Return Nothing
    End Function

End Class
