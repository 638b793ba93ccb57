' Shows calculation results in a grid, one row per summed element of each laying section, and
' reports the hovered cell to a message service. The constructor fetches the calculation,
' selection, message and language services from the application service registry and subscribes to
' their events, and Disposed removes those subscriptions. A finished calculation or a selection
' change rebuilds the grid from the selection's laying sections, and a cleared calculation empties
' it. Sections are lettered A, B, C by list index, and hovering turns the letter back into that
' index.
Imports SellaVia.Common
Imports HIT.Contract
Imports HIT.Project
Imports HIT.Services

Namespace HIT.Views
Public Class frmResults

#Region " Declarations "

    ''' <summary>
    ''' Each service is looked up once in the constructor and may be Nothing if not registered, so
    ''' every use checks for Nothing first.
    ''' </summary>
    Private _MessageSender As IMessageSender = Nothing
    Private _Calculation As ICalculation = Nothing
    Private _HitSelection As IHitSelection = Nothing
    Private m_LanguageService As ILanguageService

#End Region 'Declarations
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' If the service is missing, no handlers are attached and the grid only changes through
        ' selection events.
        _Calculation = CType(
            ApplicationServices.GetInstance().GetService(GetType(ICalculation)), ICalculation)
        If _Calculation IsNot Nothing Then
            AddHandler _Calculation.Cleared, AddressOf Calculation_Cleared
            AddHandler _Calculation.Calculated, AddressOf Calculation_Calculated
        End If

        _HitSelection = CType(
            ApplicationServices.GetInstance().GetService(GetType(IHitSelection)), IHitSelection)
        If _HitSelection IsNot Nothing Then
            AddHandler _HitSelection.ElementChanged, AddressOf HitSelection_ElementChanged
        End If

        _MessageSender = CType(
            ApplicationServices.GetInstance().GetService(GetType(IMessageSender)), IMessageSender)
        m_LanguageService = CType(ApplicationServices.GetInstance().GetService(GetType(ILanguageService)), ILanguageService)
        If m_LanguageService IsNot Nothing Then
            AddHandler m_LanguageService.CultureChanged, AddressOf CultureChanged
        End If

    End Sub

    ''' <summary>
    ''' Removing the same handlers added in the constructor stops the services' events from reaching
    ''' this form after it is disposed.
    ''' </summary>
    Private Sub frmResults_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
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

#Region "MessageSender"

    Private Sub ResultDataGridView_CellMouseLeave(sender As Object, e As DataGridViewCellEventArgs) Handles ResultDataGridView.CellMouseLeave

        ' An empty subject and value tells listeners that no cell is hovered any more.
        If _MessageSender IsNot Nothing Then _MessageSender.SendMessage(Me, New MessageSubjectValue(Nothing, Nothing))

    End Sub

    Private Sub ResultDataGridView_CellMouseEnter(sender As Object, e As DataGridViewCellEventArgs) Handles ResultDataGridView.CellMouseEnter
        ' Negative indexes mean a header cell, which has no data row to report.
        If e.RowIndex < 0 Or e.ColumnIndex < 0 Then Exit Sub
        If _MessageSender Is Nothing Then Exit Sub

        If e.ColumnIndex = Position.Index Then
            _MessageSender.SendMessage(Me, New MessageSubjectValue("Position", ResultDataGridView.Rows(e.RowIndex).Cells("HitType").Value))
        ElseIf e.ColumnIndex = LayingSection.Index Then
            ' Turns the section letter back into its zero-based index, e.g. "C" gives 67 minus 65,
            ' so 2, matching the ChrW(index + 65) used when rows are built.
            _MessageSender.SendMessage(Me, New MessageSubjectValue("LayingSection", AscW(ResultDataGridView.Rows(e.RowIndex).Cells("LayingSection").Value.ToString()) - Asc("A")))
        ElseIf e.ColumnIndex = HitType.Index Then
            ' Sends the section index and the HitType cell value joined by a comma, e.g. section B
            ' with type "DD" gives "1,DD".
            _MessageSender.SendMessage(Me, New MessageSubjectValue("PositionOnLayingSection",
                                                                   $"{AscW(ResultDataGridView.Rows(e.RowIndex).Cells("LayingSection").Value.ToString()) - Asc("A")},{ResultDataGridView.Rows(e.RowIndex).Cells("HitType").Value}"))
        End If
    End Sub

#End Region ' MessageSender

#Region "Calculation"

    Private Sub Calculation_Cleared(sender As Object, e As EventArgs)
        ResultDataGridView.Rows.Clear()
    End Sub

    Private Sub Calculation_Calculated(sender As Object, e As EventArgs)
        RefreshResultDataGridView()
    End Sub

#End Region ' Calculation

#Region "HitSelection"

    ' Change of selected elements
    Private Sub HitSelection_ElementChanged(sender As Object, e As ElementChangedEventArg)
        RefreshResultDataGridView()
    End Sub

#End Region ' HitSelection

    Private Sub RefreshResultDataGridView()
        ' Without a selection list, the method exits and leaves any existing rows in place.
        If _HitSelection Is Nothing OrElse _HitSelection.LayingSelectionList Is Nothing Then Exit Sub
        ResultDataGridView.Columns("etaVmax").Visible = True

        ' Refresh list
        If ResultDataGridView.Rows.Count > 0 Then ResultDataGridView.Rows.Clear()

        ' The list index decides the section letter, so rows for a section keep its letter even
        ' when earlier sections have no solution.
        For indexSelectionList As Integer = 0 To _HitSelection.LayingSelectionList.Count - 1
            ' A section gets detail rows only when it exists, has summed elements, and its status
            ' is OK; any other case falls through to a single placeholder row.
            If _HitSelection.LayingSelectionList(indexSelectionList) IsNot Nothing AndAlso
                _HitSelection.LayingSelectionList(indexSelectionList).SumElementList.Count > 0 AndAlso
                _HitSelection.LayingSelectionList(indexSelectionList).Status.OK Then
                For indexSumElementList As Integer = 0 To _HitSelection.LayingSelectionList(indexSelectionList).SumElementList.Count - 1
                    Dim element As IHitSumElements = _HitSelection.LayingSelectionList(indexSelectionList).SumElementList(indexSumElementList)

                    Dim row As DataGridViewRow = ResultDataGridView.Rows(ResultDataGridView.Rows.Add())

                    row.Cells("Direction").Value = _HitSelection.LayingSelectionList(indexSelectionList).Direction
                    row.Cells("LayingSection").Value = ChrW(indexSelectionList + 65).ToString()
                    row.Cells("Position").Value = element.Position
                    row.Cells("HitType").Value = element.Type
                    row.Cells("etaM").Value = element.utiliz_M
                    row.Cells("etaV").Value = element.utiliz_V
                    ' For elements with a fallback, the maximum shear column shows the fallback's
                    ' shear utilisation instead of the element's own value.
                    If TypeOf element Is IHit2Element AndAlso Not ReferenceEquals(DirectCast(element, IHit2Element).Fallback, Nothing) Then
                        row.Cells("etaVmax").Value = DirectCast(element, IHit2Element).Fallback.UtilV
                    Else
                        row.Cells("etaVmax").Value = element.utiliz_V
                        ' Only types containing DD, ZD or ZV get a formatted value, and the "0.0
                        ' %" format multiplies by 100, e.g. 0.853 becomes "85.3 %". Every other
                        ' type shows "-".
                        If element.Type.Contains("DD") Or element.Type.Contains("ZD") Or element.Type.Contains("ZV") Then
                            row.Cells("etaVmax").Value = element.utiliz_V.ToString("0.0 %")
                        Else
                            row.Cells("etaVmax").Value = "-"
                        End If
                    End If
                    row.Cells("HitCount").Value = element.Count
                    row.Cells("Weigth").Value = element.Weight
                Next
            Else
                If _HitSelection.LayingSelectionList(indexSelectionList) IsNot Nothing Then
                    ' The values fill the grid's columns by position, with the no-solution text in
                    ' the fourth column and dashes for the unused columns.
                    ResultDataGridView.Rows.Add(
                        _HitSelection.LayingSelectionList(indexSelectionList).Direction,
                        ChrW(indexSelectionList + 65).ToString(),
                        "-",
                        $"{My.Resources.NoSolution}!",
                        "-",
                        "-",
                        "-",
                        "-")
                Else
                    ' A missing section has no direction to show, so a dash takes its place.
                    ResultDataGridView.Rows.Add(
                        "-",
                        ChrW(indexSelectionList + 65).ToString(),
                        "-",
                        $"{My.Resources.NoSolution}!",
                        "-",
                        "-",
                        "-",
                        "-")
                End If
                ' The row just added is the last one, and its coloured background marks the
                ' section as having no solution.
                ResultDataGridView.Rows(ResultDataGridView.Rows.Count - 1).DefaultCellStyle.BackColor = Color.LightCoral
            End If
        Next indexSelectionList
    End Sub

    Private Function GetFallbackVisible() As Boolean
        Return _HitSelection.LayingSelectionList _
                            .SelectMany(Function(ls) ls.ElementList) _
                            .Select(Function(el) el.Element) _
                            .OfType(Of IHit2Element) _
                            .Any(Function(e) Not ReferenceEquals(e.Fallback, Nothing))

    End Function


    Private Sub CultureChanged(sender As Object, e As EventArgs)
        ' The form's own resources hold a header text for each column under the key "<column
        ' name>.HeaderText", read here for the language service's current culture.
        Dim res = New ComponentModel.ComponentResourceManager(Me.GetType())

        For Each column As DataGridViewColumn In ResultDataGridView.Columns
            column.HeaderText = res.GetString($"{column.Name}.HeaderText", m_LanguageService.Culture)
        Next
    End Sub

End Class
End Namespace
