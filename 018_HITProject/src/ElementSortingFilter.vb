' Singleton filter listing every ElementSorting value, with Without as the default. GetInstance
' creates the one instance under the mutex inherited from EnumFilter, and GetList returns the
' shared list itself rather than a copy.
Imports SellaVia.Common

''' <summary> ElementSorting のフィルタークラス </summary>
Public Class ElementSortingFilter
    Inherits EnumFilter(Of ElementSorting)
    Protected Sub New()
        For Each _val As Integer In [Enum].GetValues(GetType(ElementSorting))
            _List.Add(CType(_val, ElementSorting))
        Next

        _defaultValue = ElementSorting.Without

    End Sub

    ''' <summary> ElementSortingFilter インスタンスの取得 </summary>
    ''' <remarks>ElementSortingFilter オブジェクトのインスタンスを返します。</remarks>
    Public Shared Function GetInstance() As ElementSortingFilter
        locMutex.WaitOne()
        Try
            ' The null test runs while the mutex is held, so two threads calling at once still
            ' create only one instance.
            If locEnumFilter Is Nothing Then
                locEnumFilter = New ElementSortingFilter()
            End If
        Finally
            locMutex.ReleaseMutex()
        End Try

        Return CType(locEnumFilter, ElementSortingFilter)
    End Function

    Public Overrides Function GetList() As List(Of ElementSorting)
        Return _List
    End Function

    Public Overrides Function ToString() As String
        Return MyBase.ToString
    End Function
End Class
