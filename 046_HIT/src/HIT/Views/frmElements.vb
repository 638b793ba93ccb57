' Shows one grid row per selected element of every laying section and lets the user swap an
' element for one of its alternatives through a combo box cell. The constructor fetches the
' calculation, selection, messaging and language services from the application service locator.
' The grid is rebuilt when a calculation finishes or the selected element changes, and it is
' emptied when the calculation is cleared. Each row's combo list comes from addRow; under price
' sorting it is cut to a per-row limit and ends with a "..." entry that refills the list in full.
' Hovering over cells sends section and position messages through the message sender. Every
' handler added in the constructor is removed again when the form is disposed.
Imports HIT.Services
Imports HIT.Contract
Imports HIT.Project
Imports SellaVia.Common

Namespace HIT.Views
Public Class frmElements
  Private _MessageSender As IMessageSender = Nothing
  Private _Calculation As ICalculation = Nothing
  Private _HitSelection As IHitSelection = Nothing
  ''' <summary>
  ''' Set while RefreshResultDataGridView writes cell values, so a combo SelectedIndexChanged raised
  ''' by those writes returns without touching the selection.
  ''' </summary>
  Private isEditing As Boolean = False ' flag for editing state
  ''' <summary>
  ''' Stored once on the first combo editing control shown; ComboBox_SelectedIndexChanged and
  ''' FillComboBoxCompletely read its selection through this reference.
  ''' </summary>
  Private editComboBox As ComboBox = Nothing ' stores ComboBoxEditingControl reference
  ''' <summary>
  ''' Cell under edit, set in CellBeginEdit and used to find the row's laying section and HitType
  ''' cell; -1 until the first edit.
  ''' </summary>
  Private editColumnIndex As Integer = -1
  Private editRowIndex As Integer = -1
  ''' <summary>
  ''' Width of the type part of each combo item text; items are parsed back by taking at most this
  ''' many characters and trimming them.
  ''' </summary>
  Private Const elementTypeTextLength As Integer = 35
  Private Const priceTextLength As Integer = 10
  Private Const LambdaTextLength As Integer = 10
  Private m_LanguageService As ILanguageService
  ''' <summary>
  ''' Selects between the cut price/building-physics list and the full ordering in
  ''' sortWithoutPriceBuildingPhysics, and also changes the item text ElementText builds.
  ''' </summary>
  Private m_ElementSorting As ElementSorting = ElementSorting.PriceAndBuildingPhysics
  ''' <summary>
  ''' Raised only while FillComboBoxCompletely swaps the data source and selection, so those
  ''' programmatic changes do not re-enter the selection handler.
  ''' </summary>
  Private m_ComboBox_SelectedIndexChanged_Frozen As Boolean = False
  Private m_DefaultmaxElementCount As Integer = 10
  ''' <summary>
  ''' Combo list limit per grid row, by row index; an entry becomes Integer.MaxValue once "..." was
  ''' chosen, and the list is emptied on each calculation.
  ''' </summary>
  Private m_maxElementCountsPerElement As List(Of Integer) = New List(Of Integer)
  Private m_SortPriceAndBuildingPhysics As SortPriceAndBuildingPhysics = New SortPriceAndBuildingPhysics

  ''' <summary>
  ''' Any of the services may be missing, so each subscription is made only when its service was
  ''' found; the Disposed handler repeats the same checks.
  ''' </summary>
  Public Sub New()

    ' Dieser Aufruf ist für den Designer erforderlich.
    InitializeComponent()

    ' Fügen Sie Initialisierungen nach dem InitializeComponent() Aufruf hinzu.
    _Calculation = CType(CType(ApplicationServices.GetInstance(), IApplicationServices).GetService(GetType(ICalculation)), ICalculation)
    If Not _Calculation Is Nothing Then
      AddHandler _Calculation.Cleared, AddressOf Calculation_Cleared
      AddHandler _Calculation.Calculated, AddressOf Calculation_Calculated
    End If
    _HitSelection = CType(CType(ApplicationServices.GetInstance(), IApplicationServices).GetService(GetType(IHitSelection)), IHitSelection)
    If Not _HitSelection Is Nothing Then
      AddHandler _HitSelection.ElementChanged, AddressOf HitSelection_ElementChanged
    End If

    ' The message sender raises no events here; it is checked for Nothing at every use instead.
    _MessageSender = CType(CType(ApplicationServices.GetInstance(), IApplicationServices).GetService(GetType(IMessageSender)), IMessageSender)
    m_LanguageService = CType(CType(ApplicationServices.GetInstance(), IApplicationServices).GetService(GetType(ILanguageService)), ILanguageService)
    If Not m_LanguageService Is Nothing Then
      AddHandler m_LanguageService.CultureChanged, AddressOf CultureChanged
    End If
  End Sub

  ''' <summary>
  ''' Detaching the handlers stops the services from holding delegates to the disposed form and
  ''' calling into it.
  ''' </summary>
  Private Sub frmElements_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
    If Not _Calculation Is Nothing Then
      RemoveHandler _Calculation.Cleared, AddressOf Calculation_Cleared
      RemoveHandler _Calculation.Calculated, AddressOf Calculation_Calculated
    End If
    If Not _HitSelection Is Nothing Then
      RemoveHandler _HitSelection.ElementChanged, AddressOf HitSelection_ElementChanged
    End If
    If Not m_LanguageService Is Nothing Then
      RemoveHandler m_LanguageService.CultureChanged, AddressOf CultureChanged
    End If
  End Sub

  Private Sub ResultDataGridView_CellMouseLeave(sender As Object, e As DataGridViewCellEventArgs) Handles ResultDataGridView.CellMouseLeave
    ' Leaving a cell sends a subject/value pair of Nothing, Nothing.
    If Not _MessageSender Is Nothing Then _MessageSender.SendMessage(Me, New MessageSubjectValue(Nothing, Nothing))
  End Sub

  Private Sub ResultDataGridView_CellMouseEnter(sender As Object, e As DataGridViewCellEventArgs) Handles ResultDataGridView.CellMouseEnter
    ' Header cells report index -1 and carry no data.
    If (e.RowIndex < 0) Or (e.ColumnIndex < 0) Then
      Exit Sub
    End If
    If _MessageSender Is Nothing Then Exit Sub
    If e.ColumnIndex = Position.Index Then
      _MessageSender.SendMessage(Me, New MessageSubjectValue("Position", ResultDataGridView.Rows(e.RowIndex).Cells("HitType").Value))
    ElseIf e.ColumnIndex = LayingSection.Index Then
      ' The section letter becomes a zero-based index: "A" gives 0, "C" gives 2.
      _MessageSender.SendMessage(Me, New MessageSubjectValue("LayingSection", AscW(ResultDataGridView.Rows(e.RowIndex).Cells("LayingSection").Value.ToString) - AscW("A")))
    ElseIf e.ColumnIndex = HitType.Index Then
      ' Sends "sectionIndex,type", e.g. "2,<HitType value>" for a row in section C.
      _MessageSender.SendMessage(Me, New MessageSubjectValue("PositionOnLayingSection", String.Format("{0},{1}", AscW(ResultDataGridView.Rows(e.RowIndex).Cells("LayingSection").Value.ToString) - AscW("A"), ResultDataGridView.Rows(e.RowIndex).Cells("HitType").Value)))
    End If
  End Sub

  Private Sub Calculation_Cleared(sender As Object, e As EventArgs)
    ResultDataGridView.Rows.Clear()
  End Sub

  Private Sub Calculation_Calculated(sender As Object, e As EventArgs)
    ' Resetting the limits drops earlier "..." expansions; the refresh re-adds the default limit
    ' for each row.
    m_maxElementCountsPerElement.Clear()
    RefreshResultDataGridView()
  End Sub

  Private Sub HitSelection_ElementChanged(sender As Object, e As ElementChangedEventArg)
    RefreshResultDataGridView()
  End Sub

  ''' <summary>
  ''' One row per element of each laying section, sections in order (ComboBox_SelectedIndexChanged
  ''' counts the rows that way); the type cell offers the alternatives of the element.
  ''' </summary>
  Private Sub RefreshResultDataGridView()
    If (_HitSelection Is Nothing) OrElse (_HitSelection.LayingSelectionList Is Nothing) Then
      Return
    End If
    ' Called after the null checks above, because GetFallbackVisible reads LayingSelectionList
    ' without a check of its own.
    ResultDataGridView.Columns("etaVmax").Visible = GetFallbackVisible()
    ResultDataGridView.Rows.Clear()
    For sectionIndex As Integer = 0 To _HitSelection.LayingSelectionList.Count - 1
      Dim section As ILayingSection = _HitSelection.LayingSelectionList(sectionIndex)
      For elementIndex As Integer = 0 To section.ElementList.Count - 1
        ' One limit per grid row, kept through refreshes until the next calculation.
        If m_maxElementCountsPerElement.Count < ResultDataGridView.Rows.Count + 1 Then
          m_maxElementCountsPerElement.Add(m_DefaultmaxElementCount)
        End If
        ' The row count before adding is the index of the new row, so the third row reads limit
        ' entry 2.
        Dim rowIndex As Integer = addRow(section, elementIndex, m_maxElementCountsPerElement(ResultDataGridView.Rows.Count))
        Dim element As IHitElement = section.ElementList(elementIndex).Element
        Dim items As IList = DirectCast(DirectCast(ResultDataGridView("HitType", rowIndex), DataGridViewComboBoxCell).DataSource, BindingSource).List
        ' Every value assignment below runs with isEditing set, which keeps the selection handler
        ' from writing back to the selection.
        isEditing = True
        ResultDataGridView("Direction", rowIndex).Value = section.Direction
        ' Section index 0 gives "A"; ComboBox_SelectedIndexChanged and the hover messages turn the
        ' letter back into the index.
        ResultDataGridView("LayingSection", rowIndex).Value = ChrW(sectionIndex + AscW("A")).ToString()
        ResultDataGridView("Position", rowIndex).Value = getPosition(section, element)
        ' The entry of the chosen element: its type fills the first characters of the item text.
        ResultDataGridView("HitType", rowIndex).Value = items.Cast(Of String)().FirstOrDefault(Function(item) item.Substring(0, Math.Min(item.Length, elementTypeTextLength)).Trim() = element.Type)
        ResultDataGridView("etaM", rowIndex).Value = element.utiliz_M
        ResultDataGridView("etaV", rowIndex).Value = element.utiliz_V
        ' Only Hit2 elements carry a fallback; every other row shows "-".
        If TypeOf element Is IHit2Element AndAlso DirectCast(element, IHit2Element).Fallback IsNot Nothing Then
          ResultDataGridView("etaVmax", rowIndex).Value = DirectCast(element, IHit2Element).Fallback.UtilV
        Else
          ResultDataGridView("etaVmax", rowIndex).Value = "-"
        End If
        ResultDataGridView("Weigth", rowIndex).Value = element.Weight
        isEditing = False
      Next
    Next
  End Sub

  ''' <summary>
  ''' Builds the type padded to 35 characters followed by rounded percentages, each padded to 10
  ''' characters. Price sorting adds only the building-physics difference, e.g. "X" plus 34 spaces,
  ''' then "        12 % W/(m K)". Any other mode shows the cost percentage first and then the
  ''' difference.
  ''' </summary>
  Private Function ElementText(element As IHit2Element) As String
    Dim result As String
    If m_ElementSorting = ElementSorting.PriceAndBuildingPhysics Then
      result = element.Type.PadRight(elementTypeTextLength) & String.Format("{0} % W/(m K)", element.BuildingPhysics.PercentDifference.ToString("0").PadLeft(LambdaTextLength))
    Else
      result = element.Type.PadRight(elementTypeTextLength) & String.Format("{0} % € {1} % W/(m K)", element.Costs.PercentExpensive.ToString("0").PadLeft(priceTextLength), element.BuildingPhysics.PercentDifference.ToString("0").PadLeft(LambdaTextLength))
    End If
    Return result
  End Function

  ''' <summary>
  ''' Chosen by the static argument type; non-Hit2 elements show only their type.
  ''' </summary>
  Private Function ElementText(element As IHitElement) As String
    Return element.Type
  End Function

  ''' <summary>
  ''' Only the generic selectable over IHit2Element carries a special sort order; every other
  ''' element gets none.
  ''' </summary>
  Private Function GetSpecialSortOrder(element As ISelectableHitElement) As ESpecialSortOrder
    Dim result As ESpecialSortOrder
    If TypeOf element Is ISelectableHitElement(Of IHit2Element) Then
      result = DirectCast(element, ISelectableHitElement(Of IHit2Element)).SpecialSortOrder
    Else
      result = ESpecialSortOrder.none
    End If
    Return result
  End Function

  ''' <summary>
  ''' Builds the row's combo list and returns the index of the new row, so the caller can fill the
  ''' remaining cells.
  ''' </summary>
  Private Function addRow(section As ILayingSection, elementIndex As Integer, maxElementCount As Integer) As Integer
    Dim rowIndex As Integer = ResultDataGridView.Rows.Add()
    Dim hitTypeSelector As DataGridViewComboBoxCell = DirectCast(ResultDataGridView("HitType", rowIndex), DataGridViewComboBoxCell)
    Dim hitElements As List(Of IHitElement) = section.ElementList(elementIndex).ElementList
    Dim specialSortOrder As ESpecialSortOrder = GetSpecialSortOrder(section.ElementList(elementIndex))

    ' Splits the alternatives into Hit2 elements, which are sorted and formatted, and all others,
    ' which appear as plain type names.
    Dim hit2 As IEnumerable(Of IHit2Element) = hitElements.OfType(Of IHit2Element)()
    Dim hit1 = hitElements.Except(hit2).Select(Function(n) n.Type)

    Dim database As IHitDataBase = ApplicationServices.getSingletonService(Of IHitDataBase)()

    Dim sorted As IEnumerable(Of String) = sort(hit2, database, maxElementCount, specialSortOrder)
    ' Hit2 alternatives that have no data element in the database are listed by their plain type
    ' after the sorted entries.
    Dim hit2Fallbacks = hit2.Select(
        Function(e) New With {Key .element = e, .data = CType(database.DataElementFactory.GetElement(e.Type), IHit2DataElement)}
    ).Where(
        Function(e)
          Return e.data Is Nothing
        End Function
    ).Select(
        Function(e)
          Return e.element.Type
        End Function
    )

    ' Order is sorted Hit2 texts, then types without data, then the other types; Union keeps that
    ' order and drops repeated strings.
    Dim fullList As List(Of String) = sorted.Union(hit2Fallbacks).Union(hit1).ToList()
    ' Only the price sort cuts the list, so the placeholder stands only when it left Hit2 elements out.
    If m_ElementSorting = ElementSorting.PriceAndBuildingPhysics AndAlso m_SortPriceAndBuildingPhysics.GetSortedList(hit2, specialSortOrder).Count > maxElementCount Then
      fullList.Add("...")
    End If
    ' Each row gets its own BindingSource; RefreshResultDataGridView reads its List back to choose
    ' the matching item.
    Dim listBindingSource As New BindingSource()
    listBindingSource.DataSource = fullList
    hitTypeSelector.DataSource = listBindingSource

    Return rowIndex
  End Function

  ''' <summary>
  ''' Returns the position of the first sum element whose type equals the element's type; it returns
  ''' Nothing for a Nothing element or when no sum element matches.
  ''' </summary>
  Private Function getPosition(ByRef section As ILayingSection, ByRef element As IHitElement) As String
    If element Is Nothing Then
      Return Nothing
    End If
    For Each sumElement As IHitSumElements In section.SumElementList
      If element.Type.Equals(sumElement.Type) Then
        Return sumElement.Position
      End If
    Next
    Return Nothing
  End Function

  ''' <summary>
  ''' maxElementCount only matters under price and building-physics sorting; the other orderings
  ''' always return every Hit2 element that has data.
  ''' </summary>
  Private Function sort(hit2 As IEnumerable(Of IHit2Element), database As IHitDataBase, maxElementCount As Integer, specialSortOrder As ESpecialSortOrder) As IEnumerable(Of String)
    Dim result As IEnumerable(Of String)
    If m_ElementSorting = ElementSorting.PriceAndBuildingPhysics Then
      result = sortPriceAndBuildingPhysics(hit2, specialSortOrder, maxElementCount)
    Else
      result = sortWithoutPriceBuildingPhysics(hit2, database)
    End If
    Return result

  End Function

  Private Function sortWithoutPriceBuildingPhysics(hit2 As IEnumerable(Of IHit2Element), database As IHitDataBase) As IEnumerable(Of String)

    Dim compoundSortOrder = (From element As IHit2Element In hit2 Select element.MainType).Distinct.ToList

    ' Primary sort key: a fixed rank of the main type in Without mode, where unknown types rank 7
    ' and come last, or a percentage rounded by CInt in the price and building-physics modes (12.5
    ' gives 12 under banker's rounding).
    Dim mainTypeIndex As Func(Of IHit2Element, Integer) =
      Function(element As IHit2Element)
        Dim index As Integer
        Select Case m_ElementSorting
          Case ElementSorting.Without
            Select Case element.MainType
              Case "MVX"
                index = 0
              Case "MVXL"
                index = 1
              Case "DD"
                index = 2
              Case "DVL"
                index = 3
              Case "DDL"
                index = 4
              Case "ZVX"
                index = 5
              Case "ZDX"
                index = 6
              Case Else
                index = 7
            End Select
          Case ElementSorting.price
            index = CInt(element.Costs.PercentExpensive)
          Case ElementSorting.buildingPhysics
            index = CInt(element.BuildingPhysics.PercentDifference)
          Case Else
            index = 0
        End Select
        Return index
      End Function

    ' Hit2 elements without a data element are left out. After the main key, False sorts before
    ' True, so elements with compound shear brackets come before those with none; then diameter,
    ' bracket count and shear bar count ascend. The query runs only when enumerated.
    Dim result As IEnumerable(Of String) = From element As IHit2Element In hit2
                                           Let data = CType(database.DataElementFactory.GetElement(element.Type), IHit2DataElement)
                                           Where data IsNot Nothing
                                           Order By mainTypeIndex(element), (data.CompoundShearBrackets = 0), data.ShearbarDiameter, data.CompoundShearBrackets, data.Shearbars
                                           Select ElementText(element)

    Return result

  End Function

  Private Function sortPriceAndBuildingPhysics(hit2 As IEnumerable(Of IHit2Element), specialSortOrder As ESpecialSortOrder, maxElementCount As Integer) As IEnumerable(Of String)

    ' The order comes from the helper object; Take keeps the first maxElementCount entries, so
    ' Integer.MaxValue keeps them all.
    Dim sortedHit2 As IEnumerable(Of IHit2Element) = m_SortPriceAndBuildingPhysics.GetSortedList(hit2, specialSortOrder)
    Dim result As List(Of IHit2Element) = sortedHit2.Take(maxElementCount).ToList
    Return result.Select(Function(element) ElementText(element))

  End Function

  Private Sub ResultDataGridView_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles ResultDataGridView.EditingControlShowing
    If TypeOf e.Control Is ComboBox Then
      If editComboBox Is Nothing Then
        editComboBox = DirectCast(e.Control, ComboBox) ' save reference to the combo box control
      End If

      ' The handler is added each time an editor is shown and removed in CellEndEdit, so
      ' selections only react while a combo cell is being edited.
      AddHandler editComboBox.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged ' handle SelectedIndexChanged event
    End If

  End Sub

  Private Sub ResultDataGridView_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles ResultDataGridView.CellBeginEdit
    editColumnIndex = e.ColumnIndex
    editRowIndex = e.RowIndex

  End Sub

  Private Sub ResultDataGridView_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles ResultDataGridView.CellEndEdit
    If Not editComboBox Is Nothing Then
      RemoveHandler editComboBox.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged ' remove handler when done editing
    End If

  End Sub

  Private Sub ComboBox_SelectedIndexChanged(sender As Object, e As EventArgs)
    If m_ComboBox_SelectedIndexChanged_Frozen Then
      Return
    End If
    If isEditing Then
      Return ' no changes while editing
    End If
    If (_HitSelection Is Nothing) OrElse (_HitSelection.LayingSelectionList Is Nothing) Then
      Return
    End If

    If editComboBox.SelectedItem Is Nothing Then
      Return
    End If
    ' editColumnIndex and editRowIndex come from CellBeginEdit; only combo cells are handled here.
    If Not TypeOf ResultDataGridView(editColumnIndex, editRowIndex) Is DataGridViewComboBoxCell Then
      Return
    End If

    Dim cell As DataGridViewComboBoxCell = DirectCast(ResultDataGridView(editColumnIndex, editRowIndex), DataGridViewComboBoxCell)
    Dim sectionIndex As Integer = AscW(ResultDataGridView("LayingSection", editRowIndex).Value.ToString) - AscW("A")
    ' This starts as the grid row index and becomes the index within the section below.
    Dim elementIndex As Integer = DirectCast(sender, DataGridViewComboBoxEditingControl).EditingControlRowIndex
    ' Only the type part of the item text is compared; the "..." entry is shorter than the width
    ' and stays "...".
    Dim selectedType As String = DirectCast(editComboBox.SelectedItem, String).Substring(0, Math.Min(DirectCast(editComboBox.SelectedItem, String).Length, Me.elementTypeTextLength)).Trim()

    ' Rows are laid out section by section, so subtracting earlier section sizes gives the
    ' position within the section: with sections of 3 and 4 elements, row 5 in section B becomes
    ' element 2.
    For i As Integer = 0 To sectionIndex - 1
      elementIndex -= _HitSelection.LayingSelectionList(i).ElementList.Count
    Next
    Dim selectableElement As ISelectableHitElement = _HitSelection.LayingSelectionList(sectionIndex).ElementList(elementIndex)
    If selectedType.Equals("...") Then
      ' Mehr Einträge in der ComboBox anzeigen
      FillComboBoxCompletely(selectableElement)
      Return
    End If
    ' Type match ignores case; FirstOrDefault gives Nothing when no alternative matches.
    Dim neuesElement As IHitElement = selectableElement.ElementList.Where(Function(element) String.Equals(element.Type, selectedType, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault()
    ' An unchanged choice leaves Element unassigned.
    If Not selectableElement.Element.Equals(neuesElement) Then
      selectableElement.Element = neuesElement
    End If
  End Sub

  ''' <summary>
  ''' Builds the same list as addRow but with no limit and no "..." entry, then reopens the
  ''' drop-down on it.
  ''' </summary>
  Private Sub FillComboBoxCompletely(selectableElement As ISelectableHitElement)
    Dim database As IHitDataBase = ApplicationServices.getSingletonService(Of IHitDataBase)()
    Dim cell As DataGridViewComboBoxCell = DirectCast(ResultDataGridView("HitType", editRowIndex), DataGridViewComboBoxCell)

    Dim hit2 As IEnumerable(Of IHit2Element) = selectableElement.ElementList.OfType(Of IHit2Element)()
    Dim specialSortOrder As ESpecialSortOrder = GetSpecialSortOrder(selectableElement)
    Dim sortedElements As IEnumerable(Of String) = sort(hit2, database, Integer.MaxValue, specialSortOrder)
    Dim hit1 = selectableElement.ElementList.Except(hit2).Select(Function(n) n.Type)
    Dim hit2Fallbacks = hit2.Where(Function(e) CType(database.DataElementFactory.GetElement(e.Type), IHit2DataElement) Is Nothing).Select(Function(e) e.Type)
    Dim fullList As List(Of String) = sortedElements.Union(hit2Fallbacks).Union(hit1).ToList()
    ' Clearing the selection and replacing the data source raise SelectedIndexChanged; the frozen
    ' flag makes those calls return at once.
    m_ComboBox_SelectedIndexChanged_Frozen = True
    editComboBox.SelectedIndex = -1
    Dim listBindingSource As New BindingSource()
    listBindingSource.DataSource = fullList
    cell.DataSource = listBindingSource
    ' Reselects the entry of the current element by its trimmed type; -1 leaves nothing selected
    ' when the element is Nothing or absent.
    editComboBox.SelectedIndex = fullList.FindIndex(Function(s) selectableElement.Element IsNot Nothing AndAlso String.Equals(s.Substring(0, Math.Min(s.Length, elementTypeTextLength)).Trim(), selectableElement.Element.Type, StringComparison.InvariantCultureIgnoreCase))
    m_ComboBox_SelectedIndexChanged_Frozen = False
    ' Later refreshes keep building the full list for this row until the next calculation resets
    ' the limits.
    m_maxElementCountsPerElement(editRowIndex) = Integer.MaxValue
    ' Opens the drop-down again so the added entries are visible at once.
    editComboBox.DroppedDown = True
  End Sub

  ''' <summary>
  ''' True when at least one currently selected element is a Hit2 element that has a fallback.
  ''' </summary>
  Private Function GetFallbackVisible() As Boolean
    Return _HitSelection.LayingSelectionList.SelectMany(Function(ls As ILayingSection) ls.ElementList).Select(Function(el) el.Element).OfType(Of IHit2Element)().Any(Function(e As IHit2Element) Not e.Fallback Is Nothing)
  End Function

  Private Sub CultureChanged(sender As Object, e As EventArgs)
    Dim resources As New System.ComponentModel.ComponentResourceManager(Me.GetType())
    Dim column As DataGridViewColumn
    For Each column In ResultDataGridView.Columns
      ' Header texts are read from the form's resources under "<column name>.HeaderText" for the
      ' new culture.
      column.HeaderText = resources.GetString(String.Format("{0}.HeaderText", column.Name), m_LanguageService.Culture)
    Next
  End Sub

End Class
End Namespace
