Imports HIT.Contract

''' <summary>The second half of AChecksumProviderBase (HIT.Contract.vb): what the derived workers override, and the database comparer.</summary>
Partial Public MustInherit Class AChecksumProviderBase

    ''' <summary>Returns once no calculation is running.</summary>
    Public MustOverride Sub Await() Implements ICheckSumProvider.Await

    ''' <summary>Starts the calculation for a database that differs from the previous one.</summary>
    Protected MustOverride Sub CalculateCheckSum(dataBase As IHitDataBase)

    ''' <summary>The checksum of a text.</summary>
    Protected MustOverride Function GetChecksum(value As String) As String

    ''' <summary>Two databases count as the same when they read the same file.</summary>
    Private NotInheritable Class CheckSumDbEqualityComparer
        Implements IEqualityComparer(Of IHitDataBase)

        Public Overloads Function Equals(x As IHitDataBase, y As IHitDataBase) As Boolean Implements IEqualityComparer(Of IHitDataBase).Equals
            If x Is y Then Return True
            If x Is Nothing OrElse y Is Nothing Then Return False
            Return String.Equals(x.GetDataBaseFileName(), y.GetDataBaseFileName(), StringComparison.OrdinalIgnoreCase)
        End Function

        Public Overloads Function GetHashCode(obj As IHitDataBase) As Integer Implements IEqualityComparer(Of IHitDataBase).GetHashCode
            Return If(obj?.GetDataBaseFileName()?.ToUpperInvariant().GetHashCode(), 0)
        End Function
    End Class

End Class
