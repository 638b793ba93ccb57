' Shows one grid row per position element of the current hit selection and lets the user swap each
' row's element type from a combo box in that row. Service events drive the grid: a finished
' calculation or an element change rebuilds the rows, and a cleared calculation empties them. A
' combo box choice is written back into the laying sections' selectable elements, and then the
' grid is rebuilt. Rows ticked in the sync column share one intersected type list and change
' together. Two flags, frozen and editing, keep the selection handler from reacting to changes the
' code makes itself.
Imports System.ComponentModel
Imports HIT.Contract
Imports HIT.Project
Imports HIT.Services


Namespace HIT.Views
Public Class frmPositions

    ''' <summary>
    ''' Services are fetched once in the constructor; each may stay Nothing, and every use checks
    ''' for that first.
    ''' </summary>
    Private _MessageSender As IMessageSender = Nothing
    Private _Calculation As ICalculation = Nothing
    Private _HitSelection As IHitSelection = Nothing
    Private m_LanguageService As ILanguageService
    ''' <summary>
    ''' The grid's combo box editing control, captured the first time one is shown and reused after
    ''' that.
    ''' </summary>
    Private editComboBox As ComboBox = Nothing
    ''' <summary>
    ''' Cell being edited, taken from CellBeginEdit; the selection handler and
    ''' FillComboBoxCompletely read it to find the affected row.
    ''' </summary>
    Private editColumnIndex As Integer = -1
    Private editRowIndex As Integer = -1
    ''' <summary>
    ''' While True, ComboBox_SelectedIndexChanged ignores events, so programmatic rebinding and
    ''' reselection do not start a new element swap.
    ''' </summary>
    Private m_ComboBox_SelectedIndexChanged_Frozen As Boolean = False
    ''' <summary>
    ''' Cleared while SelectNewElement swaps elements, so ElementChanged events raised meanwhile do
    ''' not rebuild the grid halfway; one rebuild runs at the end.
    ''' </summary>
    Private m_RefreshPositionDataGridView_Allow As Boolean = True
    ''' <summary>
    ''' True only while RefreshPositionDataGridView writes cell values, so those writes are not
    ''' taken as user selections.
    ''' </summary>
    Private isEditing As Boolean = False
    ''' <summary>
    ''' Last position element list shown, in row order; SelectNewElement looks up the "..." row's
    ''' element here by type.
    ''' </summary>
    Private m_sumElements As List(Of IHitSumElements) = Nothing
    Private m_DefaultmaxElementCount As Integer = 10
    ''' <summary>
    ''' Per-row limit on how many types a row's list shows before "..." is appended; a row set to
    ''' Integer.MaxValue shows its full list.
    ''' </summary>
    Private m_maxElementCountsPerElement As List(Of Integer) = New List(Of Integer)

    ''' <summary>
    ''' Each handler added here is removed again in frmPositions_Disposed, so the services stop
    ''' calling into the form after it is gone.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        _Calculation = CType(CType(ApplicationServices.GetInstance(), SellaVia.Common.IApplicationServices).GetService(GetType(ICalculation)), ICalculation)
        If (_Calculation IsNot Nothing) Then

            AddHandler _Calculation.Cleared, AddressOf Calculation_Cleared
            AddHandler _Calculation.Calculated, AddressOf Calculation_Calculated
        End If

        _HitSelection = CType(CType(ApplicationServices.GetInstance(), SellaVia.Common.IApplicationServices).GetService(GetType(IHitSelection)), IHitSelection)
        If (_HitSelection IsNot Nothing) Then
            AddHandler _HitSelection.ElementChanged, AddressOf HitSelection_ElementChanged
        End If

        _MessageSender = CType(CType(ApplicationServices.GetInstance(), SellaVia.Common.IApplicationServices).GetService(GetType(IMessageSender)), IMessageSender)

        m_LanguageService = CType(CType(ApplicationServices.GetInstance(), SellaVia.Common.IApplicationServices).GetService(GetType(ILanguageService)), ILanguageService)
        If m_LanguageService IsNot Nothing Then
            AddHandler m_LanguageService.CultureChanged, AddressOf CultureChanged
        End If

    End Sub

    Private Sub frmPositions_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        If _Calculation IsNot Nothing Then
            RemoveHandler _Calculation.Cleared, AddressOf Calculation_Cleared
            RemoveHandler _Calculation.Calculated, AddressOf Calculation_Calculated
        End If
        If _HitSelection IsNot Nothing Then
            RemoveHandler _HitSelection.ElementChanged, AddressOf HitSelection_ElementChanged
        End If
        If m_LanguageService IsNot Nothing Then
            RemoveHandler m_LanguageService.CultureChanged, AddressOf CultureChanged
        End If
    End Sub


    ''' <summary>
    ''' Sends the hovered row's type under the subject "Position", but only over the position or
    ''' type columns and never for header cells (index -1).
    ''' </summary>
    Private Sub PositionDataGridView_CellMouseEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles PositionDataGridView.CellMouseEnter
        If (Not ((e.RowIndex < 0) Or (e.ColumnIndex < 0))) AndAlso _MessageSender IsNot Nothing Then
            If ((e.ColumnIndex = PosPosition.Index) Or (e.ColumnIndex = PosType.Index)) Then
                _MessageSender.SendMessage(Me, New MessageSubjectValue("Position", PositionDataGridView.Rows(e.RowIndex).Cells("PosType").Value))
            End If
        End If
    End Sub


    ''' <summary>
    ''' Sends an empty subject and value when the mouse leaves any cell.
    ''' </summary>
    Private Sub PositionDataGridView_CellMouseLeave(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles PositionDataGridView.CellMouseLeave
        If _MessageSender IsNot Nothing Then _MessageSender.SendMessage(Me, New MessageSubjectValue(Nothing, Nothing))
    End Sub


    Private Sub Calculation_Cleared(ByVal sender As Object, ByVal e As EventArgs)
        Me.PositionDataGridView.Rows.Clear()
    End Sub


    ''' <summary>
    ''' Resetting the per-row limits sends every row back to the default list length before the
    ''' rebuild.
    ''' </summary>
    Private Sub Calculation_Calculated(ByVal sender As Object, ByVal e As EventArgs)
        Me.m_maxElementCountsPerElement.Clear()
        RefreshPositionDataGridView()
    End Sub


    Private Sub HitSelection_ElementChanged(ByVal sender As Object, ByVal e As ElementChangedEventArg)
        If m_RefreshPositionDataGridView_Allow Then
            RefreshPositionDataGridView()
        End If
    End Sub


    ''' <summary>
    ''' Rebuilds all rows from PosElementList; nothing happens unless both the selection service and
    ''' its laying list exist.
    ''' </summary>
    Private Sub RefreshPositionDataGridView()
        If (_HitSelection IsNot Nothing) Then
            If (_HitSelection.LayingSelectionList IsNot Nothing) Then
                If (Me.PositionDataGridView.Rows.Count > 0) Then
                    Me.PositionDataGridView.Rows.Clear()
                End If

                Me.m_sumElements = _HitSelection.PosElementList

                For index As Integer = 0 To _HitSelection.PosElementList.Count - 1
                    Dim element As IHitSumElements = _HitSelection.PosElementList(index)

                    ' Grows the limit list so index Rows.Count, the index addRow will give the new
                    ' row, exists; limits already stored for earlier rows are kept.
                    If m_maxElementCountsPerElement.Count < Me.PositionDataGridView.Rows.Count + 1 Then
                        m_maxElementCountsPerElement.Add(m_DefaultmaxElementCount)
                    End If

                    Dim row_index As Integer = addRow(element, m_maxElementCountsPerElement.Item(Me.PositionDataGridView.Rows.Count))
                    ' Raises isEditing so that, while these cells are written, any combo box
                    ' selection event skips the swap logic.
                    isEditing = True
                    PositionDataGridView.Item("PosPosition", row_index).Value = element.Position
                    PositionDataGridView.Item("PosType", row_index).Value = element.Type
                    PositionDataGridView.Item("PosEtaM", row_index).Value = element.utiliz_M
                    PositionDataGridView.Item("PosEtaV", row_index).Value = element.utiliz_V
                    PositionDataGridView.Item("PosCount", row_index).Value = element.Count
                    PositionDataGridView.Item("PosWeight", row_index).Value = element.Weight
                    isEditing = False
                Next
            End If
        End If
    End Sub


    ''' <summary>
    ''' Reloads each column header from this form's resources under the key "&lt;column
    ''' name&gt;.HeaderText" for the language service's current culture.
    ''' </summary>
    Private Sub CultureChanged(sender As Object, e As EventArgs)
        Dim resources As ComponentResourceManager = New ComponentResourceManager(Me.GetType())
        For Each column As DataGridViewColumn In PositionDataGridView.Columns
            column.HeaderText = resources.GetString(String.Format("{0}.HeaderText", column.Name), m_LanguageService.Culture)
        Next
    End Sub


    ''' <summary>
    ''' Adds the selection handler each time an editing control is shown; CellEndEdit removes it, so
    ''' it is only active while a cell is being edited.
    ''' </summary>
    Private Sub PositionDataGridView_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles PositionDataGridView.EditingControlShowing
        If TypeOf (e.Control) Is ComboBox Then

            If (editComboBox Is Nothing) Then
                editComboBox = CType(e.Control, ComboBox)
            End If

            AddHandler editComboBox.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged
        End If
    End Sub


    ''' <summary>
    ''' Stores the edited cell so the later selection event knows which row and column to act on.
    ''' </summary>
    Private Sub PositionDataGridView_CellBeginEdit(ByVal sender As Object, ByVal e As DataGridViewCellCancelEventArgs) Handles PositionDataGridView.CellBeginEdit
        editColumnIndex = e.ColumnIndex
        editRowIndex = e.RowIndex
    End Sub


    Private Sub PositionDataGridView_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles PositionDataGridView.CellEndEdit
        If editComboBox Is Nothing Then
        Else
            RemoveHandler editComboBox.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged
        End If
    End Sub


    ''' <summary>
    ''' Acts only on a genuine user choice in a combo box cell: not frozen, not during a rebuild, a
    ''' laying list exists and an item is selected.
    ''' </summary>
    Private Sub ComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        If Not m_ComboBox_SelectedIndexChanged_Frozen Then
            If Not isEditing Then
                If (_HitSelection IsNot Nothing) Then
                    If (_HitSelection.LayingSelectionList IsNot Nothing) Then

                        If editComboBox.SelectedItem IsNot Nothing Then
                            If TypeOf Me.PositionDataGridView.Item(editColumnIndex, editRowIndex) Is DataGridViewComboBoxCell Then

                                Me.Cursor = Cursors.WaitCursor
                                ' Reads the sync column with GetCheckedRows, so a tick that has
                                ' not been committed yet still counts.
                                Dim checkedRows = GetCheckedRows(Me.PositionDataGridView, PosSync.Index)
                                Dim comboboxes As List(Of DataGridViewComboBoxCell) = New List(Of DataGridViewComboBoxCell)

                                ' A change spreads to all ticked rows only when two or more are
                                ' ticked and the edited row is one of them; otherwise only the
                                ' edited cell changes.
                                If checkedRows.Count > 1 And checkedRows.Where(Function(n) n.Index = editRowIndex).Count > 0 Then
                                    ' Frozen during the group change so rebinding other rows'
                                    ' cells cannot start this handler again.
                                    m_ComboBox_SelectedIndexChanged_Frozen = True

                                    For Each row As DataGridViewRow In checkedRows
                                        Dim combobox As DataGridViewComboBoxCell = CType(Me.PositionDataGridView.Item(editColumnIndex, row.Index), DataGridViewComboBoxCell)
                                        comboboxes.Add(combobox)
                                    Next
                                    SelectNewElement(comboboxes)

                                    m_ComboBox_SelectedIndexChanged_Frozen = False
                                Else
                                    Dim combobox As DataGridViewComboBoxCell = CType(Me.PositionDataGridView.Item(editColumnIndex, editRowIndex), DataGridViewComboBoxCell)
                                    comboboxes.Add(combobox)
                                    SelectNewElement(comboboxes)
                                End If
                                Me.Cursor = Cursors.Default
                            End If
                        End If

                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Two ways out: "..." makes the edited row's list complete and returns without swapping
    ''' anything; any other type swaps matching elements in all laying sections, then rebuilds the
    ''' grid.
    ''' </summary>
    Private Sub SelectNewElement(ByVal comboboxes As List(Of DataGridViewComboBoxCell))

        Dim selectableElements As List(Of ISelectableHitElement) = New List(Of ISelectableHitElement)
        ' The new type comes from the shared editing control, and the old type of each cell from
        ' its value, so a change applies to every element still holding that old type.
        Dim newTypeString As String = editComboBox.SelectedItem.ToString()

        For Each combobox As DataGridViewComboBoxCell In comboboxes
            Dim currentTypeString As String = combobox.Value.ToString()
            ' "..." is the marker addRow appends to shortened lists; the method returns at the
            ' first cell, so only the edited row is expanded.
            If (newTypeString.Equals("...")) Then
                FillComboBoxCompletely(m_sumElements.Where(Function(n) n.Type = currentTypeString).FirstOrDefault)
                Me.Cursor = Cursors.Default
                Exit Sub
            Else

                m_RefreshPositionDataGridView_Allow = False

                For Each group As ILayingSection In _HitSelection.LayingSelectionList
                    Dim elements = group.ElementList.Where(Function(n) n.Element.Type = currentTypeString).ToList
                    For Each element As ISelectableHitElement In elements
                        selectableElements.Add(element)
                    Next
                Next
            End If
        Next


        ' Each collected element takes the alternative with the new type, and only when such an
        ' alternative exists and differs from the current one; elements with no match keep their
        ' element.
        For Each selectableElement As ISelectableHitElement In selectableElements
            'get new element
            Dim newElement As IHitElement = selectableElement.ElementList.Where(Function(n) n.Type = newTypeString).FirstOrDefault()
            If Not (newElement Is Nothing) And Not (selectableElement.Element Is newElement) Then
                'Exchange element
                selectableElement.Element = newElement
            End If

        Next

        'refresh Grid
        m_RefreshPositionDataGridView_Allow = True
        ' The flag is raised before this call, so this is the single rebuild after all swaps.
        RefreshPositionDataGridView()

    End Sub


    ''' <summary>
    ''' Builds the type choices for one type: for each laying section holding elements of that type,
    ''' their alternatives are pooled and sorted, and then only the types found in every such
    ''' section are kept. Returns Nothing if no section holds the type.
    ''' </summary>
    Private Function GetStringList(ByVal elementType As String) As List(Of String)
        Dim elementLists As List(Of List(Of IHitElement)) = New List(Of List(Of IHitElement))

        For Each group As ILayingSection In _HitSelection.LayingSelectionList
            Dim selectableElements = group.ElementList.Where(Function(n) n.Element.Type = elementType)
            If (selectableElements.Count > 0) Then
                Dim elementList As List(Of IHitElement) = New List(Of IHitElement)
                For Each selectableElement As ISelectableHitElement In selectableElements
                    elementList.AddRange(selectableElement.ElementList)
                Next
                elementLists.Add(elementList)
            End If

        Next

        Dim intersected As List(Of String) = Nothing
        Dim database As IHitDataBase = ApplicationServices.getSingletonService(Of IHitDataBase)()
        ' Intersect keeps the order of the first list, so the first section's sorting decides the
        ' display order; for example {A,B,C} and {C,A} give {A,C}.
        For Each list As List(Of IHitElement) In elementLists
            Dim elementListSorted As IEnumerable(Of String) = GetElementListSorted(list, database)
            If intersected Is Nothing Then
                intersected = New List(Of String)(elementListSorted)
            Else
                intersected = intersected.Intersect(elementListSorted).ToList
            End If
        Next
        If Not intersected Is Nothing Then
            intersected = intersected.Distinct().ToList()
        End If


        Return intersected
    End Function


    ''' <summary>
    ''' Adds an empty row, binds its type combo box to the choice list and returns the new row index
    ''' for the caller to fill.
    ''' </summary>
    Private Function addRow(ByVal sumElement As IHitSumElements, ByVal maxElementCount As Integer) As Integer

        Dim row As Integer = Me.PositionDataGridView.Rows.Add()
        Dim c As DataGridViewComboBoxCell = CType(Me.PositionDataGridView.Item("PosType", row), DataGridViewComboBoxCell)

        Dim stringList As List(Of String) = GetStringList(sumElement.Type)
        Dim currentTypeIndex As Integer = stringList.IndexOf(sumElement.Type)

        ' The limit is raised so the current type is never cut off. Example: 15 types, limit 10,
        ' current type at index 12 gives max(10,13)=13, so 13 types plus "..." are shown; with
        ' only 8 types nothing is cut and no "..." is added.
        maxElementCount = Math.Max(maxElementCount, currentTypeIndex + 1)
        If stringList.Count > maxElementCount Then
            stringList = stringList.Take(maxElementCount).ToList()
            stringList.Add("...")
        End If

        ' A new BindingSource per cell gives every row its own list.
        Dim dataSource As BindingSource = New BindingSource()
        dataSource.DataSource = stringList
        c.DataSource = dataSource

        Return row
    End Function


    ''' <summary>
    ''' Shows the full choice list for the edited row; this is the step that follows choosing "...".
    ''' </summary>
    Private Sub FillComboBoxCompletely(ByVal selectableElement As IHitSumElements)
        Dim combobox As DataGridViewComboBoxCell = CType(Me.PositionDataGridView.Item("PosType", editRowIndex), DataGridViewComboBoxCell)

        Dim stringList As List(Of String) = GetStringList(selectableElement.Type)

        ' The selection is cleared before rebinding and the current type reselected afterwards,
        ' all while frozen, so neither step counts as a user choice.
        m_ComboBox_SelectedIndexChanged_Frozen = True

        If editComboBox IsNot Nothing Then
            editComboBox.SelectedIndex = -1
        End If

        Dim dataSource As BindingSource = New BindingSource()
        dataSource.DataSource = stringList
        combobox.DataSource = dataSource


        If editComboBox IsNot Nothing Then
            editComboBox.SelectedIndex = stringList.IndexOf(selectableElement.Type)
        End If
        m_ComboBox_SelectedIndexChanged_Frozen = False

        ' With the limit at Integer.MaxValue, later rebuilds keep this row's list complete until
        ' Calculation_Calculated resets the limits.
        m_maxElementCountsPerElement.Item(editRowIndex) = Integer.MaxValue

        If editComboBox IsNot Nothing Then
            ' Opening the list straight away lets the user choose from the full list at once.
            editComboBox.DroppedDown = True
        End If

    End Sub


    ''' <summary>
    ''' Returns the element types in display order. Only when at least one element is an
    ''' IHit2Element are the types ranked by main type, then looked up in the database and sorted by
    ''' shear values; otherwise the input order is kept.
    ''' </summary>
    Private Function GetElementListSorted(elements As List(Of IHitElement), database As IHitDataBase) As IEnumerable(Of String)
        Dim result = elements.Select(Function(element) element.MainType).Distinct.ToList

        ' Fixed rank for the listed main types; every other main type gets 7 and sorts last.
        Dim elementSort As Func(Of IHitElement, Integer) = Function(element As IHitElement) As Integer
                                                                Select Case element.MainType
                                                                    Case "MVX"
                                                                        Return 0
                                                                    Case "MVXL"
                                                                        Return 1
                                                                    Case "DD"
                                                                        Return 2
                                                                    Case "DVL"
                                                                        Return 3
                                                                    Case "DDL"
                                                                        Return 4
                                                                    Case "ZVX"
                                                                        Return 5
                                                                    Case "ZDX"
                                                                        Return 6
                                                                    Case Else
                                                                        Return 7
                                                                End Select
                                                            End Function

        Dim e As IEnumerable(Of String)

        ' Elements the database factory returns Nothing for are dropped. Sorting on
        ' "CompoundShearBrackets = 0" puts False before True, so entries with brackets come first,
        ' then ties are sorted by bar diameter, bracket count and bar count.
        If elements.OfType(Of IHit2Element).Any Then
            e = From element In elements
                Let data = CType(database.DataElementFactory.GetElement(element.Type), IHit2DataElement)
                Let element2 = CType(element, IHit2Element)
                Where Not Object.ReferenceEquals(data, Nothing)
                Order By elementSort(element), data.CompoundShearBrackets = 0, data.ShearbarDiameter, data.CompoundShearBrackets, data.Shearbars
                Select element2.Type
        Else
            e = elements.Select(Function(n) n.Type)
        End If

        Return e

    End Function


    ''' <summary>
    ''' Only with two or more rows ticked does each ticked row get the intersection of their choice
    ''' lists, so a type picked in one can be applied to all of them.
    ''' </summary>
    Private Sub RefreshSyncState()
        Dim checkedRows = GetCheckedRows(Me.PositionDataGridView, PosSync.Index)

        Dim selectedTypes As List(Of String) = New List(Of String)

        If checkedRows.Count > 1 Then
            Dim listOfElementStringListLists As List(Of List(Of String)) = New List(Of List(Of String))
            For Each row As DataGridViewRow In checkedRows
                Dim elementTypeString As String = row.Cells("PosType").Value.ToString()
                selectedTypes.Add(elementTypeString)
                listOfElementStringListLists.Add(GetStringList(elementTypeString))
            Next

            Dim intersected As List(Of String) = Nothing
            ' Example: lists {A,B,C} and {B,C,D} intersect to {B,C}.
            For Each elementStringList As List(Of String) In listOfElementStringListLists
                If (intersected Is Nothing) Then
                    intersected = New List(Of String)(elementStringList)
                Else
                    intersected = intersected.Intersect(elementStringList).ToList()
                End If
            Next

            For Each row As DataGridViewRow In checkedRows
                'update typeValue of combobox
                Dim combobox As DataGridViewComboBoxCell = CType(Me.PositionDataGridView.Item("PosType", row.Index), DataGridViewComboBoxCell)
                Dim elementTypeString As String = row.Cells("PosType").Value.ToString()
                Dim newList = New List(Of String)
                ' A row whose current type is not in the intersection gets that type placed first,
                ' so its cell value stays in its list; with the example above, a row of type A
                ' gets {A,B,C} and a row of type B gets {B,C}.
                If Not intersected.Contains(elementTypeString) Then
                    newList.AddRange(intersected)
                    newList.Insert(0, elementTypeString)
                Else
                    newList = intersected
                End If

                Dim dataSource As BindingSource = New BindingSource()
                dataSource.DataSource = newList
                combobox.DataSource = dataSource

            Next
        End If
    End Sub


    ''' <summary>
    ''' Reads EditedFormattedValue, not Value, so an edited checkbox counts before its change is
    ''' committed.
    ''' </summary>
    Private Function GetCheckedRows(ByVal grid As DataGridView, ByVal checkboxColumnIndex As Integer) As IEnumerable(Of DataGridViewRow)
        Dim rows As List(Of DataGridViewRow) = New List(Of DataGridViewRow)
        For iRow As Integer = 0 To grid.RowCount - 1
            Dim checkbox As DataGridViewCheckBoxCell = TryCast(grid.Item(checkboxColumnIndex, iRow), DataGridViewCheckBoxCell)

            If CType(checkbox.EditedFormattedValue, Boolean) Then
                rows.Add(grid.Rows(iRow))
            End If
        Next
        Return rows
    End Function


    ''' <summary>
    ''' Shows message boxes naming the error context. Only a ConstraintException is marked on the
    ''' row and cell and kept from being thrown again.
    ''' </summary>
    Private Sub PositionDataGridView_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles PositionDataGridView.DataError
        MessageBox.Show("Error happened " & _
            e.Context.ToString())

        If e.Context = DataGridViewDataErrorContexts.Commit Then
            MessageBox.Show("Commit error")
        End If
        If e.Context = DataGridViewDataErrorContexts.CurrentCellChange Then
            MessageBox.Show("Cell change")
        End If
        If e.Context = DataGridViewDataErrorContexts.Parsing Then
            MessageBox.Show("parsing error")
        End If
        If e.Context = DataGridViewDataErrorContexts.LeaveControl Then
            MessageBox.Show("leave control error")
        End If

        If (TypeOf (e.Exception) Is ConstraintException) Then
            Dim view As DataGridView = CType(sender, DataGridView)
            view.Rows(e.RowIndex).ErrorText = "an error"
            view.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = "an error"

            e.ThrowException = False
        End If
    End Sub


    ''' <summary>
    ''' Commits a checkbox click at once; this raises CellValueChanged right away and not only after
    ''' the cell is left.
    ''' </summary>
    Private Sub PositionDataGridView_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles PositionDataGridView.CellContentClick
        Me.PositionDataGridView.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub


    ''' <summary>
    ''' Only a change in the sync column rebuilds the shared lists of the ticked rows.
    ''' </summary>
    Private Sub PositionDataGridView_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles PositionDataGridView.CellValueChanged
        If Me.PositionDataGridView.Rows.Count > 0 And e.ColumnIndex = PosSync.Index Then
            RefreshSyncState()
        End If
    End Sub
End Class
End Namespace
