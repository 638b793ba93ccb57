' Shows the analysis results for one bearing taken from the shared bearing list. For a chosen
' force type it shows the per-load-case values, the per-node min/max for a chosen combination
' rule, and the Ex min/max values. The load handler fills the four selectors and then selects the
' first entry of each. Those selections raise the change handlers, which fill the grids through
' the three Set methods. The Set methods read CurrentBearing, which only the bearing selector's
' handler sets. The buttons pass the current selection to a separate value window.
Imports SellaVia.Calculation

Public Class frmBearing

    ''' <summary>
    ''' Shared list from GetInstance; this form only reads bearings and combination rules from it.
    ''' </summary>
    Dim BearingList As FemBearingList = FemBearingList.GetInstance()
    ''' <summary>
    ''' Scratch field that SetInternalForce and SetExForce overwrite; it holds whatever force type
    ''' was looked up last.
    ''' </summary>
    Dim CombinationValues As FemCombinationValues
    ''' <summary>
    ''' Stays Nothing until BearingNr gets a selection, and all three Set methods dereference it.
    ''' </summary>
    Dim CurrentBearing As FemBearing = Nothing
    ''' <summary>
    ''' Opacity toggle state flipped by the Ctrl key in frmBearing_KeyDown.
    ''' </summary>
    Dim _WindowTransparent As Boolean = False

    Private Sub frmBearing_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' With no bearings, no selector is filled or selected, so no handler runs and every grid
        ' stays empty.
        If BearingList.Bearing.Count <> 0 Then
            BearingNr.Items.Clear()
            For i As Integer = 0 To BearingList.Bearing.Count - 1
                BearingNr.Items.Add((i + 1).ToString())
            Next

            InternalForcesTyp.Items.Clear()
            ' The array starts with one slot and is resized to the key count before copying. The
            ' names come from bearing 0 only, but they are later looked up on whichever bearing is
            ' current.
            Dim KeyStrings As String() = New String(0) {}
            Array.Resize(KeyStrings, BearingList.Bearing(0).CombinationValueList.Keys.Count)
            BearingList.Bearing(0).CombinationValueList.Keys.CopyTo(KeyStrings, 0)
            For j As Integer = 0 To BearingList.Bearing(0).CombinationValueList.Keys.Count - 1
                InternalForcesTyp.Items.Add(KeyStrings(j))
            Next

            LoadCaseNr.Items.Clear()
            ' Entries are load case numbers 1 to maxLF, so a selector index maps to load case
            ' index + 1.
            For i As Integer = 1 To FiniteElemente.GetInstance().maxLF
                LoadCaseNr.Items.Add(i.ToString())
            Next

            Combination.Items.Clear()
            For i As Integer = 0 To BearingList.CombinationRules.Count - 1
                Combination.Items.Add(BearingList.CombinationRules.Item(i).Formular)
            Next

            ' The order matters. The bearing comes first, so CurrentBearing is set before any Set
            ' method can pass its null checks. Selecting the force type then fills only the Ex
            ' grid, because load case and combination are still unselected. Selecting the load
            ' case fills the load case grid, and selecting the combination fills the combination
            ' grid.
            BearingNr.SelectedIndex = 0
            InternalForcesTyp.SelectedIndex = 0
            LoadCaseNr.SelectedIndex = 0
            If Combination.Items.Count > 0 Then Combination.SelectedIndex = 0
        End If
    End Sub

    Private Sub Combination_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Combination.SelectedIndexChanged
        ListBoxLoadCombi.Items.Clear()
        ' The same selected index also picks CombinationValues.Combinations in SetInternalForce,
        ' so rule i pairs with Combinations(i).
        For i As Integer = 0 To BearingList.CombinationRules(Combination.SelectedIndex).CombinationsList.Count - 1
            ListBoxLoadCombi.Items.Add(BearingList.CombinationRules(Combination.SelectedIndex).CombinationsList(i))
        Next
        ' The tooltip shows how many combinations the selected rule expands to.
        ToolTip1.SetToolTip(ListBoxLoadCombi, String.Format("n = {0}", ListBoxLoadCombi.Items.Count))
        SetInternalForce()
    End Sub

    Private Sub BearingNr_SelectedIndexChanged(sender As Object, e As EventArgs) Handles BearingNr.SelectedIndexChanged
        CurrentBearing = BearingList.Bearing(BearingNr.SelectedIndex)
        SetLoadCaseValues()
        SetInternalForce()
        SetExForce()
    End Sub

    Private Sub InternalForcesTyp_SelectedIndexChanged(sender As Object, e As EventArgs) Handles InternalForcesTyp.SelectedIndexChanged
        SetLoadCaseValues()
        SetInternalForce()
        SetExForce()
    End Sub

    Private Sub LoadCaseNr_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LoadCaseNr.SelectedIndexChanged
        SetLoadCaseValues()
    End Sub

    Private Sub SetInternalForce()
        ' Both the combination and the force type must be selected, because the first picks
        ' Combinations and the second is the dictionary key.
        If Not (Combination.SelectedItem Is Nothing Or InternalForcesTyp.SelectedItem Is Nothing) Then
            CombinationValues = CurrentBearing.CombinationValueList(InternalForcesTyp.SelectedItem.ToString)
            Dim noteValues As FemNoteValues = CombinationValues.Combinations(Combination.SelectedIndex)

            InternalForcesDataGridView.Rows.Clear()

            For i As Integer = 0 To noteValues.Count - 1
                ' Rows are numbered from 1 for display, while Note is read with the zero-based i.
                InternalForcesDataGridView.Rows.Add(i + 1, noteValues.Note(i).Min, noteValues.Note(i).Max)
            Next
        End If
    End Sub

    Private Sub SetExForce()
        If Not InternalForcesTyp.SelectedItem Is Nothing Then
            CombinationValues = CurrentBearing.CombinationValueList(InternalForcesTyp.SelectedItem.ToString)

            ExDataGridView.Rows.Clear()

            For i As Integer = 0 To CombinationValues.Ex.Count - 1
                ExDataGridView.Rows.Add(i + 1, CombinationValues.Ex.Note(i).Min, CombinationValues.Ex.Note(i).Max)
            Next
        End If
    End Sub

    Private Sub SetLoadCaseValues()
        If Not (LoadCaseNr.SelectedItem Is Nothing Or InternalForcesTyp.SelectedItem Is Nothing) Then
            ' Index 0 and column 0 of the arrays are skipped, so selector index 0 reads row 1. For
            ' example, load case 3 reads loadValues(3, 1 to upperBound).
            Dim Lf As Integer = LoadCaseNr.SelectedIndex + 1
            Dim loadValues As Double(,) = Nothing
            ' A trimmed key that matches no case leaves loadValues as Nothing, so the grid is
            ' cleared and stays empty.
            Select Case (InternalForcesTyp.SelectedItem.ToString()).Trim
                Case "Vz" : loadValues = CurrentBearing.Vz
                Case "Mx" : loadValues = CurrentBearing.MX
                Case "My" : loadValues = CurrentBearing.MY
                Case "M" : loadValues = CurrentBearing.M
                Case "Vz_m" : loadValues = CurrentBearing.Vz_m
                Case "Mx_m" : loadValues = CurrentBearing.MX_m
                Case "My_m" : loadValues = CurrentBearing.MY_m
                Case "M_m" : loadValues = CurrentBearing.M_m
            End Select
            LoadCaseValuesDataGridView.Rows.Clear()
            If Not loadValues Is Nothing Then
                ' This is the upper bound of the second dimension, so there is one grid row for
                ' each column from 1 up to it.
                Dim upperBound As Integer = loadValues.GetUpperBound(1)
                LoadCaseValuesDataGridView.Columns("Values").HeaderText = (InternalForcesTyp.SelectedItem.ToString()).Trim
                For i As Integer = 1 To upperBound
                    LoadCaseValuesDataGridView.Rows.Add(i, loadValues(Lf, i))
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Pressing Ctrl toggles the form between 60% and full opacity.
    ''' </summary>
    Private Sub frmBearing_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.ControlKey
                _WindowTransparent = Not _WindowTransparent
                If _WindowTransparent Then
                    Me.Opacity = 0.6
                Else
                    Me.Opacity = 1
                End If
        End Select
    End Sub

    Private Sub LoadCaseBearingValueButton_Click(sender As Object, e As EventArgs) Handles LoadCaseBearingValueButton.Click
        Dim bv As New frmBearingValue
        ' The load case number is passed as index + 1, like Lf in SetLoadCaseValues; the value
        ' type is always min here.
        bv.Display(BearingNr.SelectedIndex, InternalForcesTyp.Text, FemBearingValue.SelectionType.LoadCase, LoadCaseNr.SelectedIndex + 1, FemCombinationValues.ValueType.min)
    End Sub

    Private Sub MinCombinationBearingValueButton_Click(sender As Object, e As EventArgs) Handles MinCombinationBearingValueButton.Click
        Dim bv As New frmBearingValue
        bv.Display(BearingNr.SelectedIndex, InternalForcesTyp.Text, FemBearingValue.SelectionType.MinMaxCombination, Combination.SelectedIndex, FemCombinationValues.ValueType.min)
    End Sub

    Private Sub MaxCombinationBearingValueButton_Click(sender As Object, e As EventArgs) Handles MaxCombinationBearingValueButton.Click
        Dim bv As New frmBearingValue
        bv.Display(BearingNr.SelectedIndex, InternalForcesTyp.Text, FemBearingValue.SelectionType.MinMaxCombination, Combination.SelectedIndex, FemCombinationValues.ValueType.max)
    End Sub

    Private Sub MinExtremeBearingValueButton_Click(sender As Object, e As EventArgs) Handles MinExtremeBearingValueButton.Click
        Dim bv As New frmBearingValue
        ' The envelope buttons pass the combination index and differ only in whether they ask for
        ' min or max.
        bv.Display(BearingNr.SelectedIndex, InternalForcesTyp.Text, FemBearingValue.SelectionType.Envelop, Combination.SelectedIndex, FemCombinationValues.ValueType.min)
    End Sub

    Private Sub MaxExtremeBearingValueButton_Click(sender As Object, e As EventArgs) Handles MaxExtremeBearingValueButton.Click
        Dim bv As New frmBearingValue
        bv.Display(BearingNr.SelectedIndex, InternalForcesTyp.Text, FemBearingValue.SelectionType.Envelop, Combination.SelectedIndex, FemCombinationValues.ValueType.max)
    End Sub
End Class
