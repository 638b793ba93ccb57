Imports System.Windows.Forms
Imports SellaVia.FEM

Namespace FEM

    ''' <summary>
    ''' Classes in the same xUnit collection never run in parallel, so the shared slab solved here
    ''' is not replaced mid-test by another FEM class.
    ''' </summary>
    <Collection("FEM")>
    Public Class FrmBearingTests

        ''' <summary>010's bearing dialog on the solved slab: one entry per bearing, its load case values and the combinations the rule stands for.</summary>
        <Fact>
        Public Sub BearingDialog_ListsTheBearingsOfTheSolvedModel()
            ' The dialog reads the bearing list when it is shown, so the slab is solved first and
            ' bearing 0 is taken from that same solution.
            FemTests.SolveSlab()
            Dim left As FemBearing = FemBearingList.GetInstance().Bearing(0)
            Using form As New SellaVia.FEM.Windows.frmBearing()
                form.Show()
                ' Find with True also searches nested controls; indexing (0) throws when the name
                ' is absent, failing the test.
                Dim bearingNr = CType(form.Controls.Find("BearingNr", True)(0), ComboBox)
                Assert.Equal(New String() {"1", "2"}, bearingNr.Items.Cast(Of String)().ToArray())
                Dim values = CType(form.Controls.Find("LoadCaseValuesDataGridView", True)(0), DataGridView)
                Assert.Equal(left.Count, values.Rows.Count)
                ' Row 0, cell 1 of the grid must hold the first bearing's Vz(1, 1).
                Assert.Equal(left.Vz(1, 1), CDbl(values.Rows(0).Cells(1).Value))
                Dim combinations = CType(form.Controls.Find("ListBoxLoadCombi", True)(0), ListBox)
                Assert.Equal(New String() {"1.35*L1+1.5*L2", "1.35*L1"}, combinations.Items.Cast(Of String)().ToArray())
            End Using
        End Sub

    End Class

End Namespace
