' Shows finite-element results for the shared FiniteElemente and FemBearingList singletons. On
' load it fills a load-case picker and a combination picker, selects the first entry of each, and
' fills the Ex grid. Changing the load case refills a grid with that case's fz values. Changing
' the combination lists its rule entries and refills a min/max grid from CombiFz. Pressing Ctrl
' switches the window between 60% and full opacity.
Imports SellaVia.FEM
Imports SellaVia.Calculation.MinMaxFunktion

Public Class frmDeformation
    Dim BearingList As FemBearingList = FemBearingList.GetInstance
    Private _WindowTransparent As Boolean = False

    Private Sub frmDeformation_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        LoadCaseNr.Items.Clear()
        ' Load cases are numbered from 1 to maxLF, so list index 0 stands for load case 1.
        For i = 1 To FiniteElemente.GetInstance.maxLF

            LoadCaseNr.Items.Add(i.ToString)

        Next

        Combination.Items.Clear()

        For i = 0 To BearingList.CombinationRules.Count - 1

            Combination.Items.Add(BearingList.CombinationRules(i).Formular)

        Next

        ' Setting SelectedIndex raises the SelectedIndexChanged handlers, which fill the grids. A
        ' combination is selected only when rules exist, because its handler indexes
        ' CombinationRules by SelectedIndex.
        If Not LoadCaseNr.Items.Count = 0 Then

            LoadCaseNr.SelectedIndex = 0

            If Combination.Items.Count > 0 Then Combination.SelectedIndex = 0

            SetExForce()

        End If

    End Sub

    Private Sub LoadCaseNr_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LoadCaseNr.SelectedIndexChanged

        SetLoadCaseValues()

    End Sub

    Private Sub Combination_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Combination.SelectedIndexChanged

        ListBoxLoadCombi.Items.Clear()
        ' The same SelectedIndex is used for CombinationRules here and for CombiFz.Combinations in
        ' SetInternalForce, so both collections must be in the same order.
        For i = 0 To BearingList.CombinationRules(Combination.SelectedIndex).CombinationsList.Count - 1

            ListBoxLoadCombi.Items.Add(BearingList.CombinationRules(Combination.SelectedIndex).CombinationsList(i))


        Next

        SetInternalForce()

    End Sub

    Private Sub SetLoadCaseValues()

        If Not LoadCaseNr.SelectedItem Is Nothing Then

            ' Converts the 0-based list index to the 1-based load case number used as fz's first
            ' index. For example, index 2 gives load case 3.
            Dim LoadCase As Integer = LoadCaseNr.SelectedIndex + 1
            '-------------------------------------------------------
            Dim fz(,) As Double = Nothing
            '-------------------------------------------------------
            LoadCaseValuesDataGridView.Rows.Clear()
            '-------------------------------------------------------
            fz = FiniteElemente.GetInstance.fz
            If Not fz Is Nothing Then
                Dim UpperBound As Integer = fz.GetUpperBound(1)
                Dim Formatierung As String = "N6"
                LoadCaseValuesDataGridView.Columns("Values").HeaderText = "fz"
                ' Adds one row for each index from 1 to the upper bound of fz's second dimension,
                ' so index 0 of that dimension is not shown.
                For i = 1 To UpperBound
                    LoadCaseValuesDataGridView.Rows.Add(New Object() {i, fz(LoadCase, i).ToString(Formatierung)})
                Next
            End If
        End If

    End Sub

    Private Sub SetInternalForce()

        If Not Combination.SelectedItem Is Nothing Then


            Dim Fz As FemNoteValues = FiniteElemente.GetInstance.CombiFz.Combinations(Combination.SelectedIndex)

            InternalForcesDataGridView.Rows.Clear()

            Dim Formatierung As String = "N6"


            For i = 0 To Fz.Count - 1

                ' Note is indexed from 0, but rows are numbered from 1.
                InternalForcesDataGridView.Rows.Add(New Object() {i + 1, Fz.Note(i).Min.ToString(Formatierung), Fz.Note(i).Max.ToString(Formatierung)})


            Next

        End If

    End Sub

    Private Sub SetExForce()

        Dim Ex As FemNoteValues = FiniteElemente.GetInstance.CombiFz.Ex

        ExDataGridView.Rows.Clear()

        Dim Formatierung As String = "N6"


        For i = 0 To Ex.Count - 1

            ExDataGridView.Rows.Add(New Object() {i + 1, Ex.Note(i).Min.ToString(Formatierung), Ex.Note(i).Max.ToString(Formatierung)})


        Next

    End Sub

    Private Sub frmDeformation_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        Select Case e.KeyCode
            Case Keys.ControlKey
                ' Each Ctrl press flips the flag, so a second press makes the window opaque again.
                _WindowTransparent = Not _WindowTransparent
                If _WindowTransparent Then

                    Me.Opacity = 0.6

                Else

                    Me.Opacity = 1

                End If
        End Select

    End Sub

End Class
