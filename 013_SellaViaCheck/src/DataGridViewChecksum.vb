' Computes a weighted sum of the numeric values in a grid's selected cells or in a whole
' DataTable. Each parsed value is multiplied by a weight built from its row and column offset: 2 ×
' (row offset + 1) × (2 × column offset + 1). Cells that don't parse as Double add nothing. A
' factory hands out one shared instance.
Imports System.Windows.Forms
Public Interface IDataGridViewChecksum
    Function CheckSum(ByVal dgv As DataGridView) As Double
    Function CheckSum(ByVal dtbl As DataTable) As Double
End Interface
Public Class DataGridViewChecksum
    Implements IDataGridViewChecksum

    Public Function CheckSum(ByVal dgv As DataGridView) As Double Implements IDataGridViewChecksum.CheckSum
        If dgv IsNot Nothing AndAlso dgv.SelectedCells.Count > 0 Then
            Dim parsedValue As Double
            Dim returnValue As Double = 0.0
            ' Offsets are measured from the selection's smallest row and column, found by this
            ' loop, so moving the same selection elsewhere gives the same sum.
            Dim minColIndex As Integer = dgv.SelectedCells(0).ColumnIndex
            Dim minRowIndex As Integer = dgv.SelectedCells(0).RowIndex
            For i As Integer = 0 To dgv.SelectedCells.Count - 1
                If dgv.SelectedCells(i).ColumnIndex < minColIndex Then minColIndex = dgv.SelectedCells(i).ColumnIndex
                If dgv.SelectedCells(i).RowIndex < minRowIndex Then minRowIndex = dgv.SelectedCells(i).RowIndex
            Next

            For Each dgvcell As DataGridViewCell In dgv.SelectedCells
                If Double.TryParse(Convert.ToString(dgvcell.Value), parsedValue) Then
                    ' Example: value 3, one row and two columns past the minimum, gives 3 × 2 × 2
                    ' × 5 = 60.
                    returnValue += parsedValue * (dgvcell.RowIndex - minRowIndex + 1) * 2 * ((dgvcell.ColumnIndex - minColIndex) * 2 + 1)
                End If
            Next

            Return returnValue
        Else
            ' A missing grid or an empty selection yields 0.
            Return 0.0
        End If

    End Function
    Public Function CheckSum(ByVal dtbl As DataTable) As Double Implements IDataGridViewChecksum.CheckSum
        If dtbl IsNot Nothing Then
            Dim parsedValue As Double
            Dim returnValue As Double = 0.0
            ' The whole table is weighted from row and column zero.
            Dim minColIndex As Integer = 0
            Dim minRowIndex As Integer = 0
            
            For col As Integer = 0 To dtbl.Columns.Count - 1
                For row As Integer = 0 To dtbl.Rows.Count - 1
                    If Double.TryParse(dtbl.Rows(row)(col).ToString(), parsedValue) Then
                        returnValue += parsedValue * (row - minRowIndex + 1) * 2 * ((col - minColIndex) * 2 + 1)
                    End If
                Next
            Next
            
            Return returnValue
        Else
            Return 0.0
        End If
    End Function
End Class
Public Class DataGridViewChecksumFactory
    ''' <summary>
    ''' Created by the first GetInstance call, then reused.
    ''' </summary>
    Shared _DataGridViewChecksum As IDataGridViewChecksum = Nothing
    Public Shared Function GetInstance() As IDataGridViewChecksum
        If _DataGridViewChecksum Is Nothing Then
            _DataGridViewChecksum = New DataGridViewChecksum
        End If
        Return _DataGridViewChecksum
    End Function
End Class
