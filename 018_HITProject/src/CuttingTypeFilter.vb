' Singleton filter that offers the CuttingType values with I_MeterElements as the default.
' GetInstance builds it once under the shared mutex, and GetList returns the same list object
' every time, so a caller that edits it changes what every later caller sees.
Imports SellaVia.Common

''' <summary> CuttingType のフィルタークラス </summary>
Public Class CuttingTypeFilter
    Inherits EnumFilter(Of CuttingType)
    Protected Sub New()
        For Each _val As Integer In [Enum].GetValues(GetType(CuttingType))
            _List.Add(CType(_val, CuttingType))
        Next
        ' Enum.GetValues returns the values sorted by their underlying value, so this drops the
        ' highest-valued CuttingType from the offered list.
        _List.RemoveAt(_List.Count - 1)
        _defaultValue = CuttingType.I_MeterElements
    End Sub

    ''' <summary> CuttingTypeFilter インスタンスの取得 </summary>
    ''' <remarks>CuttingTypeFilter オブジェクトのインスタンスを返します。</remarks>
    Public Shared Function GetInstance() As CuttingTypeFilter
        locMutex.WaitOne()
        Try
            If locEnumFilter Is Nothing Then
                locEnumFilter = New CuttingTypeFilter()
            End If
        Finally
            locMutex.ReleaseMutex()
        End Try

        Return CType(locEnumFilter, CuttingTypeFilter)
    End Function

    Public Overrides Function GetList() As List(Of CuttingType)
        Return _List
    End Function

    Public Overrides Function ToString() As String
        Return MyBase.ToString
    End Function
End Class
