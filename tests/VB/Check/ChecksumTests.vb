Imports System.Data
Imports SellaVia.Check

Public Class ChecksumTests

    Private Shared Function Table() As DataTable
        Dim t As New DataTable()
        t.Columns.Add("A", GetType(Double))
        t.Columns.Add("B", GetType(Double))
        t.Rows.Add(1.0, 2.0)
        t.Rows.Add(3.0, 4.0)
        Return t
    End Function

    <Fact>
    Public Sub CheckSum_ChangesWithOneCellAndOnlyThen()
        Dim check As IDataGridViewChecksum = New DataGridViewChecksum()
        Dim t = Table()
        ' Two tables built the same way give the same sum, so the checksum depends on the
        ' contents, not on the table instance.
        Dim before = check.CheckSum(t)
        Assert.Equal(before, check.CheckSum(Table()))
        ' Changing one cell from 3 to 4 must change the sum.
        t.Rows(1)(0) = 4.0
        Assert.NotEqual(before, check.CheckSum(t))
    End Sub

    <Fact>
    Public Sub CheckSum_WeighsPositionsSoSwappedCellsDiffer()
        Dim check As New DataGridViewChecksum()
        Dim t = Table()
        Dim before = check.CheckSum(t)
        ' Swapping 1 and 3 in column A keeps the same set of values, so only a checksum that
        ' weighs positions can tell the tables apart.
        t.Rows(0)(0) = 3.0 : t.Rows(1)(0) = 1.0
        Assert.NotEqual(before, check.CheckSum(t))
    End Sub

End Class
