' Singleton filter for SlabType with CastInSituSlab as the default. GetList narrows or restores
' the shared list according to the current model's design code, editing the same list object in
' place.
Imports SellaVia.Common

''' <summary> SlabType のフィルタークラス </summary>
Public Class SlabTypeFilter
    Inherits EnumFilter(Of SlabType)
    Protected Sub New()
        For Each _val As Integer In [Enum].GetValues(GetType(SlabType))
            _List.Add(CType(_val, SlabType))
        Next
        _defaultValue = SlabType.CastInSituSlab
    End Sub

    ''' <summary> SlabTypeFilter インスタンスの取得 </summary>
    ''' <remarks>SlabTypeFilter オブジェクトのインスタンスを返します。</remarks>
    Public Shared Function GetInstance() As SlabTypeFilter
        locMutex.WaitOne()
        Try
            If locEnumFilter Is Nothing Then
                locEnumFilter = New SlabTypeFilter()
            End If
        Finally
            locMutex.ReleaseMutex()
        End Try

        Return CType(locEnumFilter, SlabTypeFilter)
    End Function

    Public Overrides Function GetList() As List(Of SlabType)
        Dim _designCode As String = CType(_ViewController.Model, HitPosition).GeneralStatements.DesignCode

        ' For "US HIT2" only CastInSituSlab is offered; the Count > 1 test skips the rebuild when
        ' the list is already reduced.
        If _designCode = "US HIT2" Then
            If _List.Count > 1 Then
                _List.Clear()
                _List.Add(SlabType.CastInSituSlab)
            End If
        Else
            ' Any other code refills the list when it is shorter than the enum, for example after
            ' a "US HIT2" call left one entry, restoring all values in enum order.
            If _List.Count < [Enum].GetValues(GetType(SlabType)).Length Then
                _List.Clear()
                For Each _val As Integer In [Enum].GetValues(GetType(SlabType))
                    _List.Add(CType(_val, SlabType))
                Next
            End If
        End If
        Return _List
    End Function

    Public Overrides Function ToString() As String
        Return MyBase.ToString
    End Function
End Class
