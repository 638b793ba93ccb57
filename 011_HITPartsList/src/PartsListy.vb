Imports HIT.Contract
Imports HIT.Project

''' <summary>
''' The parts list of the positions ticked in the wizard, shared by the wizard, the printing
''' (042) and the Excel export (032): one row per result element of each position, and the rows
''' summed over all positions per element.
''' </summary>
Public Class PartsListy
    Implements IPartsListy

    Private Shared s_instance As PartsListy

    Private Sub New()
    End Sub

    Public Shared Function GetInstance() As PartsListy
        If s_instance Is Nothing Then s_instance = New PartsListy()
        Return s_instance
    End Function

    Public ReadOnly Property PartsListSinglePositionsList As New List(Of IPartsListSinglePositions) Implements IPartsListy.PartsListSinglePositionsList
    Public ReadOnly Property PartsListSumOfPositionsList As New List(Of IPartsListSumOfPositions) Implements IPartsListy.PartsListSumOfPositionsList
    Public ReadOnly Property TotalNumberOfBalconies As Integer Implements IPartsListy.TotalNumberOfBalconies

    Public Sub Clear()
        PartsListSinglePositionsList.Clear()
        PartsListSumOfPositionsList.Clear()
        _TotalNumberOfBalconies = 0
    End Sub

    ''' <summary>
    ''' Adds a row for each result element of the position, shown under <paramref name="positionName"/>;
    ''' the number per position is the position's count times the element's count.
    ''' </summary>
    Public Sub AddPosition(positionName As String, position As HitPosition)
        _TotalNumberOfBalconies += position.Count
        For Each element As IHitSumElements In position.Results.PosElementList
            PartsListSinglePositionsList.Add(New SinglePosition(PartsListSinglePositionsList.Count + 1, positionName, element.Type, element.ArticleNumber, position.Count, position.Count * element.Count))
        Next
    End Sub

    ''' <summary>Sums the rows of equal elements (same description and stock number) in the order they first appear.</summary>
    Public Sub CreateSumOfPositions()
        PartsListSumOfPositionsList.Clear()
        For Each group In PartsListSinglePositionsList.GroupBy(Function(r) Tuple.Create(r.Description, r.StockNo))
            PartsListSumOfPositionsList.Add(New SumOfPositions(PartsListSumOfPositionsList.Count + 1, group.Key.Item1, group.Key.Item2, group.Sum(Function(r) r.NumberOfPosition)))
        Next
    End Sub

    Private Class SinglePosition
        Implements IPartsListSinglePositions

        Public Sub New(no As Integer, position As String, description As String, stockNo As String, numberOfBalconies As Integer, numberOfPosition As Integer)
            Me.No = no
            Me.Position = position
            Me.Description = description
            Me.StockNo = stockNo
            Me.NumberOfBalconies = numberOfBalconies
            Me.NumberOfPosition = numberOfPosition
        End Sub

        Public ReadOnly Property No As Integer Implements IPartsListSinglePositions.No
        Public ReadOnly Property Position As String Implements IPartsListSinglePositions.Position
        Public ReadOnly Property Description As String Implements IPartsListSinglePositions.Description
        Public ReadOnly Property StockNo As String Implements IPartsListSinglePositions.StockNo
        Public ReadOnly Property NumberOfBalconies As Integer Implements IPartsListSinglePositions.NumberOfBalconies
        Public ReadOnly Property NumberOfPosition As Integer Implements IPartsListSinglePositions.NumberOfPosition
    End Class

    Private Class SumOfPositions
        Implements IPartsListSumOfPositions

        Public Sub New(no As Integer, description As String, stockNo As String, quantitySum As Integer)
            Me.No = no
            Me.Description = description
            Me.StockNo = stockNo
            Me.QuantitySum = quantitySum
        End Sub

        Public ReadOnly Property No As Integer Implements IPartsListSumOfPositions.No
        Public ReadOnly Property Description As String Implements IPartsListSumOfPositions.Description
        Public ReadOnly Property StockNo As String Implements IPartsListSumOfPositions.StockNo
        Public ReadOnly Property QuantitySum As Integer Implements IPartsListSumOfPositions.QuantitySum
    End Class

End Class
