' Displays the equilibrium load sums from the shared FiniteElemente instance, one list entry per
' sum numbered from 1; selecting an entry shows its action and reaction in kN to three decimals.
Imports SellaVia.FEM.FiniteElemente

Public Class frmConditionOfEquilibrium

    Private SumList As List(Of LoadSum)

    Private Sub frmConditionOfEquilibrium_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ListBox1.Items.Clear()

        ' List position i corresponds to SumList(i) and is labelled i + 1.
        SumList = FiniteElemente.GetInstance.ConditionOfEquilibrium
        For i As Integer = 0 To SumList.Count - 1
            ListBox1.Items.Add((i + 1).ToString)
        Next

        ' Setting the index raises SelectedIndexChanged, which fills the labels; with no sums they
        ' stay untouched.
        If SumList.Count > 0 Then ListBox1.SelectedIndex = 0

    End Sub

    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged
        Dim mySum As LoadSum = SumList(ListBox1.SelectedIndex)
        SumActionLabel.Text = String.Format("{0:N3} kN", mySum.Action)
        SumReactionLabel.Text = String.Format("{0:N3} kN", mySum.Reaction)
    End Sub

    Private Sub OkButton_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        Me.Close()
    End Sub
End Class
