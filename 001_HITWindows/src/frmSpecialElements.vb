' Windows Forms page that edits the special-elements data of the current HitPosition model: an
' HT-elements switch with two load boxes and two lifting-moment boxes, a transport-anchor switch,
' and four grids of parts along X and Y (HT element margins, and transport anchor margin, width
' and name). Model changes reach the form through ModelPropertyChanged, which caches the model's
' HITSpecialElements in m_specialElements and rebuilds every control from it. User edits go the
' other way through the checkbox, text box and grid handlers and the add and delete buttons, which
' write straight into that cached object. Grid row i always stands for item i of the matching
' parts list, so each add, delete and refresh keeps the grid and the list in the same order and
' count. The checkbox and text box handlers skip their write while m_specialElements is not a
' HITSpecialElements, which covers the time before the first model notification.
Imports SellaVia.Common
Imports System.ComponentModel
Imports SellaVia.Measurement
Imports SellaVia.Services
Imports SellaVia.Log
Imports HIT.Contract
Imports HIT.Project
Imports HIT.Services

''' <summary>
''' Attached to the view controller in the constructor, so it receives model property notifications
''' through IView.ModelPropertyChanged.
''' </summary>
Public Class frmSpecialElements
    Inherits frmViewBase
    Implements SellaVia.Common.IView

    ''' <summary>
    ''' Fetched from the application services in the constructor; if it comes back Nothing, no
    ''' CultureChanged handler is attached and CultureChanged never runs.
    ''' </summary>
    Private m_LanguageService As ILanguageService
    ''' <summary>
    ''' Cached special elements of the current model, set by ModelPropertyChanged and
    ''' RefreshAllValues; every table refresh and every write-back from the grids goes through this
    ''' reference.
    ''' </summary>
    Private m_specialElements As ISpecialElements
    ''' <summary>
    ''' True from CellBeginEdit to CellEndEdit of the X HT element grid; the CellValidating and
    ''' CellValidated handlers act only while it is set, so a cell that is merely entered and left
    ''' is neither parsed nor written back. The next three flags do the same for the Y grid and the
    ''' two transport anchor grids.
    ''' </summary>
    Private _XHTElementCellBeginEdit As Boolean = False
    Private _YHTElementCellBeginEdit As Boolean = False
    Private _XTransportAnchorCellBeginEdit As Boolean = False
    Private _YTransportAnchorCellBeginEdit As Boolean = False
    ''' <summary>
    ''' Assigning the culture's separator string to a Char keeps its first character;
    ''' EditingControl_KeyPress reads it again on every key so a culture switch after construction
    ''' is honoured.
    ''' </summary>
    Private NumberDecimalSeparator As Char = Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator
    ''' <summary>
    ''' Editing TextBoxes of the four grids, remembered so that each gets the KeyPress filter
    ''' attached only once.
    ''' </summary>
    Dim EditingControlX As TextBox = Nothing
    Dim EditingControlY As TextBox = Nothing
    Dim EditingControlTransportAnchorX As TextBox = Nothing 'Textbox_XTransportAnchor 
    Dim EditingControlTransportAnchorY As TextBox = Nothing 'Textbox_YTransportAnchor

#Region "initial and Implementation of IView"

    Public Sub New()
        InitializeComponent()
        ' Attaching first means the controller can already notify this view while the remaining
        ' setup runs.
        ViewController.Attach(Me)
        m_LanguageService = CType(CType(ApplicationServices.GetInstance(), IApplicationServices).GetService(GetType(ILanguageService)), ILanguageService)
        If m_LanguageService IsNot Nothing Then AddHandler m_LanguageService.CultureChanged, AddressOf CultureChanged

        ' m_specialElements is still Nothing at this point, so the table refreshes inside return
        ' at once and only labels, units and column headers are set.
        RefreshMearsureUnits()

        ' Until a model arrives, the two panels simply follow the checkbox states from the
        ' designer.
        HTElementsPanel.Visible = chkHTElements.Checked
        TransportAnchorPanel.Visible = chkTransportAnchor.Checked
    End Sub

    ''' <summary>
    ''' Rebuilds the whole page whenever one of the listed model properties changes: the HT and
    ''' transport anchor switches, geometry case, design code, bearing piece types and part margins.
    ''' Any other property name is ignored.
    ''' </summary>
    Public Sub ModelPropertyChanged(sender As Object, e As PropertyChangedEventArgs) _
                Implements IView.ModelPropertyChanged
        Try
            Select Case e.PropertyName
                Case "IModel", "HITHTElements.HTElements", "TransportAnchors.TransportAnchors",
                     "Geomentry.GeometryCase", "GeneralStatements.DesignCode",
                     "HitBearingCase2.Piece", "HitBearingCase3.Piece", "HitBearingCase4.Piece", "HitBearingCase5.Piece", "HitBearingCase6.Piece",
                     "HTElementPart.Margin"

                    Dim hitpos As HitPosition = ViewController.Model
                    Dim bearingData As HitBearingBase = hitpos.Bearing.GetComponent(Of HitBearingBase)()

                    Dim specialElements As HITSpecialElements = hitpos.SpecialElements
                    ' Cached before the refresh calls because they read m_specialElements instead
                    ' of taking a parameter.
                    m_specialElements = specialElements
                    ' Runs before RefreshAllValues on purpose: for the blocked geometry cases it
                    ' unchecks the box, whose handler writes False into HTElements.HTElements;
                    ' RefreshAllValues then reads that False back, so the model flag and the box
                    ' agree.
                    RefreshHTEnabled()
                    RefreshHTElementPartTable() 'Here 

                    RefreshTransportAnchorPartTable() 'Here 

                    ' Setting the checkboxes here raises their CheckedChanged handlers, which
                    ' write the same values back into the model and show or hide the panels.
                    RefreshAllValues(specialElements)
                    ' Panel layout depends on the bearing's piece type and concrete bearing class,
                    ' not on the special elements themselves.
                    SetXYSpecialElementsPanelVisibility(bearingData)
                    SetXYTransportAnchorPanelVisibility(bearingData)
            End Select
        Catch ex As Exception
            ' The error is logged together with the model's data XML and not rethrown, so a failed
            ' rebuild leaves the page partly refreshed but open.
            LogWriter.Write(ELogType.ERRORLOG, ex, ApplicationServices.getSingletonService(Of IDataElementService).Root.GetDataXML(CType(CType(CType(ApplicationServices.GetInstance(), IApplicationServices).GetService(GetType(IViewController)), IController).Model, HitPosition)))
        End Try
    End Sub

#End Region

#Region "special elements check"

    ''' <summary>
    ''' Also fires when RefreshHTEnabled or RefreshAllValues set Checked from code. TypeOf on
    ''' Nothing is False, so before the first model notification only the box itself changes and the
    ''' panel keeps its state.
    ''' </summary>
    Private Sub chkHTElements_CheckedChanged(sender As Object, e As EventArgs) Handles chkHTElements.CheckedChanged
        If TypeOf m_specialElements Is HITSpecialElements Then
            m_specialElements.HTElements.HTElements = chkHTElements.Checked
            HTElementsPanel.Visible = chkHTElements.Checked
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the HT switch, for the transport anchor flag and its panel.
    ''' </summary>
    Private Sub chkTransportAnchor_CheckedChanged(sender As Object, e As EventArgs) Handles chkTransportAnchor.CheckedChanged
        If TypeOf m_specialElements Is HITSpecialElements Then
            m_specialElements.TransportAnchors.TransportAnchors = chkTransportAnchor.Checked
            TransportAnchorPanel.Visible = chkTransportAnchor.Checked

        End If
    End Sub
#End Region

#Region "navigate between TabPages"

    ''' <summary>
    ''' Moves to the next tab page; on the last page it starts the calculation service instead. The
    ''' page's parent is cast to TabControl, so the page must sit directly in a TabControl.
    ''' </summary>
    Private Sub SpecialElementsContinueButton_Click(sender As Object, e As EventArgs) Handles SpecialElementsContinueButton.Click
        Dim tabControl As TabControl = CType(SpecialElementsTabPage.Parent, TabControl)
        If tabControl.SelectedIndex < tabControl.TabCount - 1 Then
            tabControl.SelectedIndex += 1
        Else
            ' Repaints the button before the calculation call runs, so its pressed state is drawn
            ' first.
            CType(sender, Button).Refresh()
            Dim calculation As ICalculation = CType(CType(ApplicationServices.GetInstance(), IApplicationServices).GetService(GetType(ICalculation)), ICalculation)
            calculation.Start()
        End If
    End Sub

    ''' <summary>
    ''' Steps back one tab page and does nothing on the first page.
    ''' </summary>
    Private Sub SpecialElementsBackButton_Click(sender As Object, e As EventArgs) Handles SpecialElementsBackButton.Click
        Dim tabControl As TabControl = CType(SpecialElementsTabPage.Parent, TabControl)
        If tabControl.SelectedIndex > 0 Then
            tabControl.SelectedIndex -= 1
        End If
    End Sub

#End Region

#Region "Textbox Loads"

    ''' <summary>
    ''' The text goes unparsed into a property indexed by the current point-load unit; the unit
    ''' argument tells the model which unit the typed number is in.
    ''' </summary>
    Private Sub txtParallelToJoints_Validated(sender As Object, e As EventArgs) Handles txtParallelToJoints.Validated
        If TypeOf m_specialElements Is HITSpecialElements Then
            m_specialElements.HTElements.LoadsParallelToJoints(locAppMeasureUnit.PointloadUnit) = txtParallelToJoints.Text
        End If
    End Sub

    Private Sub txtVerticalToJoints_Validated(sender As Object, e As EventArgs) Handles txtVerticalToJoints.Validated
        If TypeOf m_specialElements Is HITSpecialElements Then
            m_specialElements.HTElements.LoadsVerticalToJoints(locAppMeasureUnit.PointloadUnit) = txtVerticalToJoints.Text
        End If
    End Sub

    ''' <summary>
    ''' Written in Validating rather than Validated; e.Cancel is never set, so focus always moves on
    ''' even if the text cannot be used.
    ''' </summary>
    Private Sub txtLiftingMomentsX_Validating(sender As Object, e As CancelEventArgs) Handles txtLiftingMomentsX.Validating
        If TypeOf m_specialElements Is HITSpecialElements Then
            m_specialElements.HTElements.LiftingMoments(locAppMeasureUnit.PointMomentUnit) = txtLiftingMomentsX.Text
        End If
    End Sub

    ''' <summary>
    ''' Same as the X lifting moment, for the Y value, in the current point-moment unit.
    ''' </summary>
    Private Sub txtLiftingMomentsY_Validating(sender As Object, e As CancelEventArgs) Handles txtLiftingMomentsY.Validating
        If TypeOf m_specialElements Is HITSpecialElements Then
            m_specialElements.HTElements.LiftingMomentsY(locAppMeasureUnit.PointMomentUnit) = txtLiftingMomentsY.Text
        End If
    End Sub
#End Region

#Region "X横向support datagrid设置"

    'DataGridView_specialelements_X 
    'non public methods hinzufügen
    Private Sub XAddButton_Click(sender As Object, e As EventArgs) Handles XAddButton.Click
        ' The new part brings its default margin, which the grid shows formatted in the slab
        ' linear unit. The grid row is added before the part is appended, so both land at the same
        ' index: with 2 rows, the new row is numbered "3" and the part becomes list item 2.
        Dim newPart As New HTElementPart
        XSpecialElementsDataGridView.Rows.Add(
            (XSpecialElementsDataGridView.RowCount + 1).ToString(),
            locAppMeasureUnit.ValueToStringWithFormat(newPart.Margin(locAppMeasureUnit.SlabLinearUnit), EVarNameID.Margin_slab_SpecialElement))
        ' Requires m_specialElements to hold a HITSpecialElements, since this cast is not guarded
        ' by a TypeOf test.
        CType(m_specialElements, HITSpecialElements).HTElements.XHTElementsParts.Add(newPart)
    End Sub

    ''' <summary>
    ''' Deletes every row that has at least one selected cell, after a Yes/No question whose default
    ''' button is No, and removes the part at the same index from XHTElementsParts.
    ''' </summary>
    Private Sub XDelButton_Click(sender As Object, e As EventArgs) Handles XDelButton.Click
        If XSpecialElementsDataGridView.CurrentRow IsNot Nothing Then

            If MessageBox.Show(My.Resources.InputResources.WouldYouLikeToDeleteTheMarkedSupports,
                                My.Resources.InputResources.Delete,
                                MessageBoxButtons.YesNo, MessageBoxIcon.Question,
                                MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then

                Dim selCells As DataGridViewSelectedCellCollection = XSpecialElementsDataGridView.SelectedCells
                If selCells.Count <> 0 Then
                    ' Paired with the Enabled = True and the single Refresh below, which run after
                    ' all rows and parts are gone.
                    Me.ViewController.Enabled = False

                    ' Several selected cells can share a row, so the row indices are collected
                    ' without duplicates and then sorted.
                    Dim lstRowIndices As New List(Of Integer)
                    For i As Integer = 0 To selCells.Count - 1
                        If Not lstRowIndices.Contains(selCells.Item(i).RowIndex) Then
                            lstRowIndices.Add(selCells.Item(i).RowIndex)
                        End If
                    Next
                    lstRowIndices.Sort()

                    ' Removing from the highest index down keeps the lower indices valid: with
                    ' rows {1, 3} selected, row 3 goes first and row 1 is still row 1. Grid and
                    ' model are cut at the same index so they stay aligned.
                    For i As Integer = lstRowIndices.Count - 1 To 0 Step -1
                        XSpecialElementsDataGridView.Rows.RemoveAt(lstRowIndices(i))
                        CType(m_specialElements, HITSpecialElements).HTElements.XHTElementsParts.RemoveAt(lstRowIndices(i))
                    Next
                    ' Only rows from the lowest removed index on need new numbers. Example: rows 0
                    ' to 4, delete 1 and 3; three rows remain and indices 1 and 2 are renumbered 2
                    ' and 3.
                    Dim firstRow As Integer = lstRowIndices.Item(0)
                    For i As Integer = firstRow To XSpecialElementsDataGridView.Rows.Count - 1
                        XSpecialElementsDataGridView.Rows(i).Cells("No").Value = i + 1
                    Next

                    Me.ViewController.Enabled = True
                    Me.ViewController.Refresh()
                End If
            End If
        End If
    End Sub

#End Region

#Region "Y横向 support datagrid 设置"

    'DataGridView_specialelements_Y
    'non public methods hinzufügen
    Private Sub YAddButton_Click(sender As Object, e As EventArgs) Handles YAddButton.Click
        ' Same as the X add, on the Y grid and YHTElementsParts, formatted with the Y margin
        ' format id.
        Dim newPart As New HTElementPart
        YSpecialElementsDataGridView.Rows.Add(
            (YSpecialElementsDataGridView.RowCount + 1).ToString(),
            locAppMeasureUnit.ValueToStringWithFormat(newPart.Margin(locAppMeasureUnit.SlabLinearUnit), EVarNameID.Margin_slab_Y_SpecialElement))
        CType(m_specialElements, HITSpecialElements).HTElements.YHTElementsParts.Add(newPart)
    End Sub

    ''' <summary>
    ''' Same steps as the X delete on the Y grid and YHTElementsParts; here the number column is
    ''' "YNo".
    ''' </summary>
    Private Sub YDelButton_Click(sender As Object, e As EventArgs) Handles YDelButton.Click
        If YSpecialElementsDataGridView.CurrentRow IsNot Nothing Then
            If MessageBox.Show(My.Resources.InputResources.WouldYouLikeToDeleteTheMarkedSupports,
                                My.Resources.InputResources.Delete,
                                MessageBoxButtons.YesNo, MessageBoxIcon.Question,
                                MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then

                Dim selCells As DataGridViewSelectedCellCollection = YSpecialElementsDataGridView.SelectedCells
                If selCells.Count <> 0 Then
                    Me.ViewController.Enabled = False

                    Dim lstRowIndices As New List(Of Integer)
                    For i As Integer = 0 To selCells.Count - 1
                        If Not lstRowIndices.Contains(selCells.Item(i).RowIndex) Then
                            lstRowIndices.Add(selCells.Item(i).RowIndex)
                        End If
                    Next
                    lstRowIndices.Sort()

                    For i As Integer = lstRowIndices.Count - 1 To 0 Step -1
                        YSpecialElementsDataGridView.Rows.RemoveAt(lstRowIndices(i))
                        CType(m_specialElements, HITSpecialElements).HTElements.YHTElementsParts.RemoveAt(lstRowIndices(i))
                    Next
                    Dim firstRow As Integer = lstRowIndices.Item(0)
                    For i As Integer = firstRow To YSpecialElementsDataGridView.Rows.Count - 1
                        YSpecialElementsDataGridView.Rows(i).Cells("YNo").Value = i + 1
                    Next

                    Me.ViewController.Enabled = True
                    Me.ViewController.Refresh()
                End If
            End If
        End If
    End Sub
#End Region

#Region "X 横向transportanchor datagridview，增加减少按钮的功能"

    'DataGridView_XTransportAnchor
    'non public methods hinzufügen

    Private Sub XTransportAnchorAddButton_Click(sender As Object, e As EventArgs) Handles XTransportAnchorAddButton.Click
        ' The values are passed in column order: number, margin and width in the slab linear unit,
        ' then the part's name. The part is appended after the row so both share the same index.
        Dim m_xtransportanchorpart As New TransportAnchorPart
        XTransportAnchorDataGridView.Rows.Add(
            (XTransportAnchorDataGridView.RowCount + 1).ToString(),
            locAppMeasureUnit.ValueToStringWithFormat(m_xtransportanchorpart.Margin(locAppMeasureUnit.SlabLinearUnit), EVarNameID.Margin_slab_XTransportAnchor),
            locAppMeasureUnit.ValueToStringWithFormat(m_xtransportanchorpart.Width(locAppMeasureUnit.SlabLinearUnit), EVarNameID.Width_XTransportAnchor),
            m_xtransportanchorpart.Name)
        CType(m_specialElements, HITSpecialElements).TransportAnchors.XTransportAnchorParts.Add(m_xtransportanchorpart)
    End Sub

    ''' <summary>
    ''' Same steps as the HT element delete, on the X transport anchor grid and
    ''' XTransportAnchorParts; the number column is "XTransportAnchorNo".
    ''' </summary>
    Private Sub XTransportAnchorDelButton_Click(sender As Object, e As EventArgs) Handles XTransportAnchorDelButton.Click
        If XTransportAnchorDataGridView.CurrentRow IsNot Nothing Then

            If MessageBox.Show(My.Resources.InputResources.WouldYouLikeToDeleteTheMarkedSupports,
                                My.Resources.InputResources.Delete,
                                MessageBoxButtons.YesNo, MessageBoxIcon.Question,
                                MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then

                Dim selCells As DataGridViewSelectedCellCollection = XTransportAnchorDataGridView.SelectedCells
                If selCells.Count <> 0 Then
                    Me.ViewController.Enabled = False

                    Dim lstRowIndices As New List(Of Integer)
                    For i As Integer = 0 To selCells.Count - 1
                        If Not lstRowIndices.Contains(selCells.Item(i).RowIndex) Then
                            lstRowIndices.Add(selCells.Item(i).RowIndex)
                        End If
                    Next
                    lstRowIndices.Sort()

                    For i As Integer = lstRowIndices.Count - 1 To 0 Step -1
                        XTransportAnchorDataGridView.Rows.RemoveAt(lstRowIndices(i))
                        CType(m_specialElements, HITSpecialElements).TransportAnchors.XTransportAnchorParts.RemoveAt(lstRowIndices(i))

                    Next
                    Dim firstRow As Integer = lstRowIndices.Item(0)
                    For i As Integer = firstRow To XTransportAnchorDataGridView.Rows.Count - 1
                        XTransportAnchorDataGridView.Rows(i).Cells("XTransportAnchorNo").Value = i + 1
                    Next

                    Me.ViewController.Enabled = True
                    Me.ViewController.Refresh()
                End If
            End If
        End If
    End Sub

#End Region

#Region "Y transportanchor datagridview，增加减少按钮的功能"
    'DataGridView_YTransportAnchor
    'non public methods hinzufügen

    Private Sub YTransportAnchorAddButton_Click(sender As Object, e As EventArgs) Handles YTransportAnchorAddButton.Click
        ' Same as the X transport anchor add, for the Y grid and YTransportAnchorParts, with the Y
        ' format ids.
        Dim m_ytransportanchorpart As New TransportAnchorPart
        YTransportAnchorDataGridView.Rows.Add(
            (YTransportAnchorDataGridView.RowCount + 1).ToString(),
            locAppMeasureUnit.ValueToStringWithFormat(m_ytransportanchorpart.Margin(locAppMeasureUnit.SlabLinearUnit), EVarNameID.Margin_slab_YTransportAnchor),
            locAppMeasureUnit.ValueToStringWithFormat(m_ytransportanchorpart.Width(locAppMeasureUnit.SlabLinearUnit), EVarNameID.Width_YTransportAnchor),
            m_ytransportanchorpart.Name)
        CType(m_specialElements, HITSpecialElements).TransportAnchors.YTransportAnchorParts.Add(m_ytransportanchorpart)
    End Sub

    ''' <summary>
    ''' Same steps as the other deletes, on the Y transport anchor grid and YTransportAnchorParts;
    ''' the number column is "YTransportAnchorNo".
    ''' </summary>
    Private Sub YTransportAnchorDeleteButton_Click(sender As Object, e As EventArgs) Handles YTransportAnchorDeleteButton.Click
        If YTransportAnchorDataGridView.CurrentRow IsNot Nothing Then

            If MessageBox.Show(My.Resources.InputResources.WouldYouLikeToDeleteTheMarkedSupports,
                                My.Resources.InputResources.Delete,
                                MessageBoxButtons.YesNo, MessageBoxIcon.Question,
                                MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then

                Dim selCells As DataGridViewSelectedCellCollection = YTransportAnchorDataGridView.SelectedCells
                If selCells.Count <> 0 Then
                    Me.ViewController.Enabled = False

                    Dim lstRowIndices As New List(Of Integer)
                    For i As Integer = 0 To selCells.Count - 1
                        If Not lstRowIndices.Contains(selCells.Item(i).RowIndex) Then
                            lstRowIndices.Add(selCells.Item(i).RowIndex)
                        End If
                    Next
                    lstRowIndices.Sort()

                    For i As Integer = lstRowIndices.Count - 1 To 0 Step -1
                        YTransportAnchorDataGridView.Rows.RemoveAt(lstRowIndices(i))
                        CType(m_specialElements, HITSpecialElements).TransportAnchors.YTransportAnchorParts.RemoveAt(lstRowIndices(i))
                    Next
                    Dim firstRow As Integer = lstRowIndices.Item(0)
                    For i As Integer = firstRow To YTransportAnchorDataGridView.Rows.Count - 1
                        YTransportAnchorDataGridView.Rows(i).Cells("YTransportAnchorNo").Value = i + 1
                    Next

                    Me.ViewController.Enabled = True
                    Me.ViewController.Refresh()
                End If
            End If

        End If
    End Sub

#End Region

#Region "X 横向 Spezielle Elemente"

    ''' <summary>
    ''' Marks the start of a user edit so the validating handlers know this cell was actually
    ''' edited.
    ''' </summary>
    Private Sub XSpecialElementsDataGridView_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) _
        Handles XSpecialElementsDataGridView.CellBeginEdit
        _XHTElementCellBeginEdit = True
    End Sub

    ''' <summary>
    ''' Clears the edit mark, so later focus changes through this grid are neither parsed nor
    ''' written back.
    ''' </summary>
    Private Sub XSpecialElementsDataGridView_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles XSpecialElementsDataGridView.CellEndEdit
        _XHTElementCellBeginEdit = False
    End Sub

    Private Sub YSpecialElementsDataGridView_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) _
        Handles YSpecialElementsDataGridView.CellBeginEdit
        _YHTElementCellBeginEdit = True
    End Sub

    Private Sub YSpecialElementsDataGridView_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles YSpecialElementsDataGridView.CellEndEdit
        _YHTElementCellBeginEdit = False
    End Sub

#End Region

#Region "Datagridview 仅输入数字"

    ''' <summary>
    ''' Shared KeyPress filter for the editing TextBoxes of all four grids; only the first branch
    ''' changes the typed character.
    ''' </summary>
    Private Sub EditingControl_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        NumberDecimalSeparator = Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator
        Select Case Asc(e.KeyChar)  'Tastatureingaben werden Asc-Codiert
            Case 44, 46   '. , (Komma, Punkt)
                ' Either a comma or a period is turned into the current culture's decimal
                ' separator, so with a comma culture, typing "." enters ",".
                If Not e.KeyChar.Equals(NumberDecimalSeparator) Then e.KeyChar = NumberDecimalSeparator
            Case Else   'alles andere wird behandlet, ob im String erlaubt
                Dim Dummy As Double
                ' e.Handled = True would drop the key; the condition lists the cases in which it
                ' is kept, based on the text with the new key appended.
                e.Handled = Not (Double.TryParse(CType(sender, TextBox).Text & e.KeyChar, Dummy) Or
                    (CType(sender, TextBox).Text & e.KeyChar).GetType Is GetType(String) Or
                    e.KeyChar = "-"c Or e.KeyChar = Chr(Keys.Back))
        End Select
    End Sub

    ''' <summary>
    ''' The grid reuses one editing TextBox for its cells, so the filter is attached on the first
    ''' showing only; attaching it again on every edit would stack handlers.
    ''' </summary>
    Private Sub XSpecialElementsDataGridView_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) _
        Handles XSpecialElementsDataGridView.EditingControlShowing
        If TypeOf e.Control Is TextBox Then
            If EditingControlX Is Nothing Then
                EditingControlX = CType(e.Control, TextBox)
                AddHandler EditingControlX.KeyPress, AddressOf EditingControl_KeyPress
            End If
        End If
    End Sub

    Private Sub YSpecialElementsDataGridView_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) _
        Handles YSpecialElementsDataGridView.EditingControlShowing
        If TypeOf e.Control Is TextBox Then
            If EditingControlY Is Nothing Then
                EditingControlY = CType(e.Control, TextBox)
                AddHandler EditingControlY.KeyPress, AddressOf EditingControl_KeyPress
            End If
        End If
    End Sub

#End Region

#Region "datagridview to property"
    'DataGridView_specialelements_X 

    Private Sub XSpecialElementsDataGridView_CellValidated(sender As Object, e As DataGridViewCellEventArgs) _
        Handles XSpecialElementsDataGridView.CellValidated
        ' Writes the committed value into the part only after a real edit; only the "Space" column
        ' maps to the model, so other columns are ignored here.
        If _XHTElementCellBeginEdit Then
            Dim data As HitPosition = ViewController.Model
            ' Row e.RowIndex is used directly as the list index, relying on the row and list
            ' alignment kept by add, delete and refresh.
            Dim part As IHTElementPart = CType(m_specialElements, HITSpecialElements).HTElements.XHTElementsParts(e.RowIndex)
            Select Case XSpecialElementsDataGridView.Columns(e.ColumnIndex).Name
                Case "Space"
                    ' CellValidating has already rejected text that Double.TryParse cannot read in
                    ' the current culture, and CDbl converts it with that same culture.
                    part.Margin(locAppMeasureUnit.SlabLinearUnit) =
                        CDbl(XSpecialElementsDataGridView.CurrentCell.Value)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' While an edit is active, cancelling keeps the editor open until the text parses as a number;
    ''' this applies to every column of the grid.
    ''' </summary>
    Private Sub XSpecialElementsDataGridView_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) _
        Handles XSpecialElementsDataGridView.CellValidating
        Dim headerText As String = XSpecialElementsDataGridView.Columns(e.ColumnIndex).Name
        If _XHTElementCellBeginEdit Then
            Dim Dummy As Double
            e.Cancel = Not Double.TryParse(e.FormattedValue.ToString, Dummy)
        End If
    End Sub

    'DataGridView_specialelements_Y

    Private Sub YSpecialElementsDataGridView_CellValidated(sender As Object, e As DataGridViewCellEventArgs) _
        Handles YSpecialElementsDataGridView.CellValidated
        ' Same as the X write-back, for the "YSpace" column and YHTElementsParts.
        If _YHTElementCellBeginEdit Then
            Dim data As HitPosition = ViewController.Model
            Dim part As IHTElementPart = CType(m_specialElements, HITSpecialElements).HTElements.YHTElementsParts(e.RowIndex)
            Select Case YSpecialElementsDataGridView.Columns(e.ColumnIndex).Name
                Case "YSpace"
                    part.Margin(locAppMeasureUnit.SlabLinearUnit) =
                        CDbl(YSpecialElementsDataGridView.CurrentCell.Value)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Same numeric check as the X grid, for the Y HT element grid.
    ''' </summary>
    Private Sub YSpecialElementsDataGridView_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) _
        Handles YSpecialElementsDataGridView.CellValidating
        Dim headerText As String = YSpecialElementsDataGridView.Columns(e.ColumnIndex).Name
        If _YHTElementCellBeginEdit Then
            Dim Dummy As Double
            e.Cancel = Not Double.TryParse(e.FormattedValue.ToString, Dummy)
        End If
    End Sub

#End Region

#Region "DatagridView to property 横向 传输锚杆"

    Private Sub XTransportAnchorDataGridView_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) _
        Handles XTransportAnchorDataGridView.CellBeginEdit
        _XTransportAnchorCellBeginEdit = True
    End Sub

    Private Sub XTransportAnchorDataGridView_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) _
        Handles XTransportAnchorDataGridView.CellEndEdit
        _XTransportAnchorCellBeginEdit = False
    End Sub

    'DataGridView_XTransportAnchor
    Private Sub XTransportAnchorDataGridView_CellValidated(sender As Object, e As DataGridViewCellEventArgs) _
        Handles XTransportAnchorDataGridView.CellValidated
        ' Maps the three editable columns to margin, width and name of the transport anchor part
        ' at the same index.
        If _XTransportAnchorCellBeginEdit Then
            Dim data As HitPosition = ViewController.Model
            Dim transportAnchorPart As ITransportAnchorPart = CType(m_specialElements, HITSpecialElements).TransportAnchors.XTransportAnchorParts(e.RowIndex)
            Select Case XTransportAnchorDataGridView.Columns(e.ColumnIndex).Name
                Case "XTransportAnchorSpace"
                    transportAnchorPart.Margin(locAppMeasureUnit.SlabLinearUnit) = CDbl(XTransportAnchorDataGridView.CurrentCell.Value)
                Case "XTransportAnchorWidth"
                    transportAnchorPart.Width(locAppMeasureUnit.SlabLinearUnit) = CDbl(XTransportAnchorDataGridView.CurrentCell.Value)
                Case "XTransportAnchorName"
                    ' The name is stored as typed, without a number check.
                    transportAnchorPart.Name = CType(XTransportAnchorDataGridView.CurrentCell.Value, String)
            End Select
        End If
    End Sub

    Private Sub XTransportAnchorDataGridView_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) _
        Handles XTransportAnchorDataGridView.CellValidating
        Dim headerText As String = XTransportAnchorDataGridView.Columns(e.ColumnIndex).Name
        If _XTransportAnchorCellBeginEdit Then
            ' The name column only requires a String as formatted value, so any text passes; all
            ' other columns must parse as a number.
            If headerText = "XTransportAnchorName" Then
                e.Cancel = Not (e.FormattedValue.GetType Is GetType(String))
            Else
                Dim Dummy As Double
                e.Cancel = Not Double.TryParse(e.FormattedValue.ToString, Dummy)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same one-time attachment of the shared KeyPress filter, for the X transport anchor grid's
    ''' editor.
    ''' </summary>
    Private Sub XTransportAnchorDataGridView_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) _
        Handles XTransportAnchorDataGridView.EditingControlShowing
        If TypeOf e.Control Is TextBox Then
            If EditingControlTransportAnchorX Is Nothing Then
                EditingControlTransportAnchorX = CType(e.Control, TextBox)
                AddHandler EditingControlTransportAnchorX.KeyPress, AddressOf EditingControl_KeyPress
            End If
        End If
    End Sub
#End Region

#Region "DatagridView to property 横向 传输锚杆"

    Private Sub YTransportAnchorDataGridView_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) _
        Handles YTransportAnchorDataGridView.CellBeginEdit
        ' Same edit flag as the X transport anchor grid, for the Y grid.
        _YTransportAnchorCellBeginEdit = True
    End Sub

    Private Sub YTransportAnchorDataGridView_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) _
        Handles YTransportAnchorDataGridView.CellEndEdit
        _YTransportAnchorCellBeginEdit = False
    End Sub

    Private Sub YTransportAnchorDataGridView_CellValidated(sender As Object, e As DataGridViewCellEventArgs) _
        Handles YTransportAnchorDataGridView.CellValidated

        ' Same column mapping as the X transport anchor grid, on YTransportAnchorParts.
        If _YTransportAnchorCellBeginEdit Then
            Dim data As HitPosition = ViewController.Model
            Dim transportAnchorPart As ITransportAnchorPart = CType(m_specialElements, HITSpecialElements).TransportAnchors.YTransportAnchorParts(e.RowIndex)
            Select Case YTransportAnchorDataGridView.Columns(e.ColumnIndex).Name
                Case "YTransportAnchorSpace"
                    transportAnchorPart.Margin(locAppMeasureUnit.SlabLinearUnit) = CDbl(YTransportAnchorDataGridView.CurrentCell.Value)
                Case "YTransportAnchorWidth"
                    transportAnchorPart.Width(locAppMeasureUnit.SlabLinearUnit) = CDbl(YTransportAnchorDataGridView.CurrentCell.Value)
                Case "YTransportAnchorName"
                    transportAnchorPart.Name = CType(YTransportAnchorDataGridView.CurrentCell.Value, String)
            End Select

        End If
    End Sub

    ''' <summary>
    ''' Same rule as the X transport anchor grid: the name column accepts any string, the others
    ''' must parse as a number.
    ''' </summary>
    Private Sub YTransportAnchorDataGridView_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) _
        Handles YTransportAnchorDataGridView.CellValidating

        Dim headerText As String = YTransportAnchorDataGridView.Columns(e.ColumnIndex).Name

        If _YTransportAnchorCellBeginEdit Then
            If headerText = "YTransportAnchorName" Then
                e.Cancel = Not (e.FormattedValue.GetType Is GetType(String))
            Else
                Dim Dummy As Double
                e.Cancel = Not Double.TryParse(e.FormattedValue.ToString, Dummy)
            End If
        End If

    End Sub

    ''' <summary>
    ''' One-time KeyPress attachment for the Y transport anchor grid's editor.
    ''' </summary>
    Private Sub YTransportAnchorDataGridView_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) _
        Handles YTransportAnchorDataGridView.EditingControlShowing
        If TypeOf e.Control Is TextBox Then
            If EditingControlTransportAnchorY Is Nothing Then
                EditingControlTransportAnchorY = CType(e.Control, TextBox)
                AddHandler EditingControlTransportAnchorY.KeyPress, AddressOf EditingControl_KeyPress
            End If
        End If
    End Sub
#End Region

#Region "value"

    ''' <summary>
    ''' Copies the scalar values and the two switches from the model into the controls; returns at
    ''' once on Nothing, which is the case when CultureChanged runs before any model was loaded.
    ''' </summary>
    Private Sub RefreshAllValues(ByVal data As ISpecialElements)
        If data Is Nothing Then Return
        m_specialElements = data
        ' Each value is read in the user's current unit and formatted by its own format id; both
        ' lifting moments share the LiftingMoments format id.
        txtParallelToJoints.Text = locAppMeasureUnit.ValueToStringWithFormat(
            CType(data, HITSpecialElements).HTElements.LoadsParallelToJoints(locAppMeasureUnit.PointloadUnit),
            EVarNameID.LoadsParallelToJoints)
        txtVerticalToJoints.Text = locAppMeasureUnit.ValueToStringWithFormat(
            CType(data, HITSpecialElements).HTElements.LoadsVerticalToJoints(locAppMeasureUnit.PointloadUnit),
            EVarNameID.LoadsVerticalToJoints)
        txtLiftingMomentsX.Text = locAppMeasureUnit.ValueToStringWithFormat(
            CType(data, HITSpecialElements).HTElements.LiftingMoments(locAppMeasureUnit.PointMomentUnit),
            EVarNameID.LiftingMoments)
        txtLiftingMomentsY.Text = locAppMeasureUnit.ValueToStringWithFormat(
            CType(data, HITSpecialElements).HTElements.LiftingMomentsY(locAppMeasureUnit.PointMomentUnit),
            EVarNameID.LiftingMoments)
        ' Assigning Checked raises CheckedChanged only if the value changes; the handler then
        ' writes the same flag back and sets the panel's visibility.
        chkHTElements.Checked = CType(data, HITSpecialElements).HTElements.HTElements
        chkTransportAnchor.Checked = CType(data, HITSpecialElements).TransportAnchors.TransportAnchors
        ' Set directly because CheckedChanged does not fire when the box already had this value,
        ' which would leave the panel as it was.
        TransportAnchorPanel.Visible = chkTransportAnchor.Checked
    End Sub

    ''' <summary>
    ''' Geometry cases "Case1_1", "Case1_2", "Case5" and design code "US HIT2" force the HT switch
    ''' off and lock it; in all other cases it is unlocked and its checked state is left as it is.
    ''' </summary>
    Private Sub RefreshHTEnabled()
        Dim hitpos As HitPosition = ViewController.Model
        If hitpos.Geometry.GeometryCase = "Case1_1" Or hitpos.Geometry.GeometryCase = "Case1_2" Or
           hitpos.Geometry.GeometryCase = "Case5" Or hitpos.GeneralStatements.DesignCode = "US HIT2" Then
            chkHTElements.Checked = False
            chkHTElements.Enabled = False
        Else
            chkHTElements.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Re-creates the grid rows only when their count differs from the list, then rewrites number
    ''' and margin of each row. Example: 3 parts and 2 rows gives a clear, 3 new rows, and numbers 1
    ''' to 3; with equal counts the rows are reused and overwritten.
    ''' </summary>
    Private Sub RefreshHTElementPartTable()
        If m_specialElements IsNot Nothing Then
            Dim htElementsPart As IHTElementPart

            Dim lstXHTElementsParts As HTElementPartList = CType(m_specialElements, HITSpecialElements).HTElements.XHTElementsParts
            If XSpecialElementsDataGridView.Rows.Count <> lstXHTElementsParts.Count Then
                XSpecialElementsDataGridView.Rows.Clear()
                If lstXHTElementsParts.Count > 0 Then
                    ' Adding rows by count needs at least one row, hence the guard for an empty
                    ' list.
                    XSpecialElementsDataGridView.Rows.Add(lstXHTElementsParts.Count)
                End If
            End If
            For i As Integer = 0 To lstXHTElementsParts.Count - 1
                htElementsPart = lstXHTElementsParts(i)
                XSpecialElementsDataGridView.Rows(i).Cells("No").Value = (i + 1)
                XSpecialElementsDataGridView.Rows(i).Cells("Space").Value = locAppMeasureUnit.ValueToStringWithFormat(htElementsPart.Margin(locAppMeasureUnit.SlabLinearUnit), EVarNameID.Margin_slab_SpecialElement)
            Next

            Dim lstYHTElementsParts As HTElementPartList = CType(m_specialElements, HITSpecialElements).HTElements.YHTElementsParts
            If YSpecialElementsDataGridView.Rows.Count <> lstYHTElementsParts.Count Then
                YSpecialElementsDataGridView.Rows.Clear()
                If lstYHTElementsParts.Count > 0 Then
                    YSpecialElementsDataGridView.Rows.Add(lstYHTElementsParts.Count)
                End If
            End If
            For i As Integer = 0 To lstYHTElementsParts.Count - 1
                htElementsPart = lstYHTElementsParts(i)
                YSpecialElementsDataGridView.Rows(i).Cells("YNo").Value = (i + 1)
                YSpecialElementsDataGridView.Rows(i).Cells("YSpace").Value = locAppMeasureUnit.ValueToStringWithFormat(htElementsPart.Margin(locAppMeasureUnit.SlabLinearUnit), EVarNameID.Margin_slab_Y_SpecialElement)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same count check and rewrite as the HT element table, filling number, margin, width and name
    ''' for both transport anchor grids.
    ''' </summary>
    Private Sub RefreshTransportAnchorPartTable()
        If m_specialElements IsNot Nothing Then
            Dim transportAnchorPart As ITransportAnchorPart

            Dim lstXTransportAnchorParts As TransportAnchorPartList = CType(m_specialElements, HITSpecialElements).TransportAnchors.XTransportAnchorParts
            If XTransportAnchorDataGridView.Rows.Count <> lstXTransportAnchorParts.Count Then
                XTransportAnchorDataGridView.Rows.Clear()
                If lstXTransportAnchorParts.Count > 0 Then
                    XTransportAnchorDataGridView.Rows.Add(lstXTransportAnchorParts.Count)
                End If
            End If
            For i As Integer = 0 To lstXTransportAnchorParts.Count - 1
                transportAnchorPart = lstXTransportAnchorParts(i)
                XTransportAnchorDataGridView.Rows(i).Cells("XTransportAnchorNo").Value = (i + 1)
                XTransportAnchorDataGridView.Rows(i).Cells("XTransportAnchorSpace").Value = locAppMeasureUnit.ValueToStringWithFormat(transportAnchorPart.Margin(locAppMeasureUnit.SlabLinearUnit), EVarNameID.Margin_slab_XTransportAnchor)
                XTransportAnchorDataGridView.Rows(i).Cells("XTransportAnchorWidth").Value = locAppMeasureUnit.ValueToStringWithFormat(transportAnchorPart.Width(locAppMeasureUnit.SlabLinearUnit), EVarNameID.Width_XTransportAnchor)
                XTransportAnchorDataGridView.Rows(i).Cells("XTransportAnchorName").Value = transportAnchorPart.Name
            Next

            Dim lstYTransportAnchorParts As TransportAnchorPartList = CType(m_specialElements, HITSpecialElements).TransportAnchors.YTransportAnchorParts
            If YTransportAnchorDataGridView.Rows.Count <> lstYTransportAnchorParts.Count Then
                YTransportAnchorDataGridView.Rows.Clear()
                If lstYTransportAnchorParts.Count > 0 Then
                    YTransportAnchorDataGridView.Rows.Add(lstYTransportAnchorParts.Count)
                End If
            End If
            For i As Integer = 0 To lstYTransportAnchorParts.Count - 1
                transportAnchorPart = lstYTransportAnchorParts(i)
                YTransportAnchorDataGridView.Rows(i).Cells("YTransportAnchorNo").Value = (i + 1)
                YTransportAnchorDataGridView.Rows(i).Cells("YTransportAnchorSpace").Value = locAppMeasureUnit.ValueToStringWithFormat(transportAnchorPart.Margin(locAppMeasureUnit.SlabLinearUnit), EVarNameID.Margin_slab_YTransportAnchor)
                YTransportAnchorDataGridView.Rows(i).Cells("YTransportAnchorWidth").Value = locAppMeasureUnit.ValueToStringWithFormat(transportAnchorPart.Width(locAppMeasureUnit.SlabLinearUnit), EVarNameID.Width_YTransportAnchor)
                YTransportAnchorDataGridView.Rows(i).Cells("YTransportAnchorName").Value = transportAnchorPart.Name
            Next
        End If
    End Sub

#End Region

#Region "Language"

    ''' <summary>
    ''' Re-applies localized resources to the tab page and the form, then reformats values and unit
    ''' labels for the new culture.
    ''' </summary>
    Private Sub CultureChanged(sender As Object, e As EventArgs)
        Dim componentResourceManager As New ComponentResourceManager(Me.GetType)
        m_LanguageService.ApplyResources(componentResourceManager, SpecialElementsTabPage, m_LanguageService.Culture, True)
        m_LanguageService.ApplyResources(componentResourceManager, Me, m_LanguageService.Culture, True)
        RefreshAllValues(m_specialElements)
        RefreshMearsureUnits()
    End Sub

#End Region

#Region "SpeziallPanel & TransportAnchorPanel 面板大小"

    ''' <summary>
    ''' Panel按照雪橇长度做Cellvisiable
    ''' </summary>
    Private Sub SetXYSpecialElementsPanelVisibility(bearingData As HitBearingBase)
        ' The lifting moment label, box and picture are hidden for both directions, and no code on
        ' this page shows them again.
        Dim hitpos As HitPosition = ViewController.Model
        lblLiftingMomentsX.Visible = False
        txtLiftingMomentsX.Visible = False
        PictureBoxMx.Visible = False
        lblLiftingMomentsY.Visible = False
        txtLiftingMomentsY.Visible = False
        PictureBoxMy.Visible = False
        Dim visibleX As Boolean = False
        Dim visibleY As Boolean = False
        ' One-piece bearings show neither grid; multi-piece bearings show the X grid and, only for
        ' HitBearingCase3, the Y grid. Any other piece type leaves both hidden.
        If bearingData.Piece = BearingPieceType.OnePiece Then
            visibleX = False
            visibleY = False
        End If
        If bearingData.Piece = BearingPieceType.Multipiece Then
            visibleX = True
            visibleY = TypeOf bearingData Is HitBearingCase3
        End If
        ' LoadsPanel moves up under the lowest visible grid panel: for a multi-piece Case 3
        ' bearing its top becomes YSpecialElementsPanel.Top plus its height; with no grid shown it
        ' takes the X panel's top.
        If visibleY Then
            LoadsPanel.Top = YSpecialElementsPanel.Top + YSpecialElementsPanel.Height
        ElseIf visibleX Then
            LoadsPanel.Top = XSpecialElementsPanel.Top + XSpecialElementsPanel.Height
        Else
            LoadsPanel.Top = XSpecialElementsPanel.Top
        End If
        XSpecialElementsPanel.Visible = visibleX
        YSpecialElementsPanel.Visible = visibleY

        ' Grids stay visible but read-only while the HT switch is off.
        XSpecialElementsDataGridView.Enabled = chkHTElements.Checked
        YSpecialElementsDataGridView.Enabled = chkHTElements.Checked
    End Sub

    ''' <summary>
    ''' Shows the Y transport anchor panel only for HitBearingCase4 and HitBearingCase5; the X
    ''' panel's visibility is not changed here.
    ''' </summary>
    Private Sub SetXYTransportAnchorPanelVisibility(bearingData As HitBearingBase)
        Me.YTransportAnchorPanel.Visible = TypeOf bearingData Is HitBearingCase4 Or TypeOf bearingData Is HitBearingCase5
    End Sub

#End Region

    Public Function GetPanel() As Panel
        Return If(SpecialElementsPanel Is Nothing, Nothing, SpecialElementsPanel)
    End Function

#Region "RefreshMearsureUnits"

    ''' <summary>
    ''' Updates the unit labels of the load and moment boxes, writes the unit symbol into the margin
    ''' column headers, and refreshes the tables so their margins appear in the newly selected slab
    ''' linear unit.
    ''' </summary>
    Protected Overrides Sub RefreshMearsureUnits()
        ControlRefreshUnit(Of Pointload)(Me.lblParallelToJoints, Me.txtParallelToJoints, CurrentPointloadUnit, locAppMeasureUnit.PointloadUnit, EVarNameID.LoadsParallelToJoints)
        ControlRefreshUnit(Of Pointload)(Me.lblVerticalToJoints, Me.txtVerticalToJoints, CurrentPointloadUnit, locAppMeasureUnit.PointloadUnit, EVarNameID.LoadsVerticalToJoints)
        ControlRefreshUnit(Of PointMoment)(Me.lblLiftingMomentsX, Me.txtLiftingMomentsX, CurrentPointMomentUnit, locAppMeasureUnit.PointMomentUnit, EVarNameID.LiftingMoments)
        ControlRefreshUnit(Of PointMoment)(Me.lblLiftingMomentsY, Me.txtLiftingMomentsY, CurrentPointMomentUnit, locAppMeasureUnit.PointMomentUnit, EVarNameID.LiftingMoments)

        Me.XSpecialElementsDataGridView.Columns("No").HeaderText = My.Resources.InputResources.No
        Me.YSpecialElementsDataGridView.Columns("YNo").HeaderText = My.Resources.InputResources.No

        ' The resource text is a format string whose placeholder takes the symbol of the current
        ' slab linear unit.
        Me.XSpecialElementsDataGridView.Columns("Space").HeaderText = String.Format(My.Resources.InputResources.Space, CType(locAppMeasureUnit.SlabLinearUnit, MeasurementUnit).Symbol)
        Me.YSpecialElementsDataGridView.Columns("YSpace").HeaderText = String.Format(My.Resources.InputResources.Space, CType(locAppMeasureUnit.SlabLinearUnit, MeasurementUnit).Symbol)

        RefreshHTElementsPartTable()
        RefreshTransportAnchorPartTable()
    End Sub

    ''' <summary>
    ''' Performs the same count check and rewrite as RefreshHTElementPartTable; it is the variant
    ''' that RefreshMearsureUnits calls, so a unit change reformats the margins.
    ''' </summary>
    Private Sub RefreshHTElementsPartTable() 'Here 
        If m_specialElements IsNot Nothing Then
            Dim htElementsPart As IHTElementPart

            Dim lstXHTElementsParts As HTElementPartList = CType(m_specialElements, HITSpecialElements).HTElements.XHTElementsParts
            If XSpecialElementsDataGridView.Rows.Count <> lstXHTElementsParts.Count Then
                XSpecialElementsDataGridView.Rows.Clear()
                If lstXHTElementsParts.Count > 0 Then
                    XSpecialElementsDataGridView.Rows.Add(lstXHTElementsParts.Count)
                End If
            End If
            For i As Integer = 0 To lstXHTElementsParts.Count - 1
                htElementsPart = lstXHTElementsParts(i)
                XSpecialElementsDataGridView.Rows(i).Cells("No").Value = (i + 1)
                XSpecialElementsDataGridView.Rows(i).Cells("Space").Value = locAppMeasureUnit.ValueToStringWithFormat(htElementsPart.Margin(locAppMeasureUnit.SlabLinearUnit), EVarNameID.Margin_slab_SpecialElement)
            Next

            Dim lstYHTElementsParts As HTElementPartList = CType(m_specialElements, HITSpecialElements).HTElements.YHTElementsParts
            If YSpecialElementsDataGridView.Rows.Count <> lstYHTElementsParts.Count Then
                YSpecialElementsDataGridView.Rows.Clear()
                If lstYHTElementsParts.Count > 0 Then
                    YSpecialElementsDataGridView.Rows.Add(lstYHTElementsParts.Count)
                End If
            End If
            For i As Integer = 0 To lstYHTElementsParts.Count - 1
                htElementsPart = lstYHTElementsParts(i)
                YSpecialElementsDataGridView.Rows(i).Cells("YNo").Value = (i + 1)
                YSpecialElementsDataGridView.Rows(i).Cells("YSpace").Value = locAppMeasureUnit.ValueToStringWithFormat(htElementsPart.Margin(locAppMeasureUnit.SlabLinearUnit), EVarNameID.Margin_slab_Y_SpecialElement)
            Next
        End If
    End Sub

#End Region

End Class
