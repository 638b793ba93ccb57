' Singleton filter for FireProtectionType whose offered list and default depend on the design code
' of the current HitPosition model. The constructor lists every value, and each GetList call edits
' that same list in place by removing or restoring None, so the result of one call carries into
' the next. DefaultValue is set only inside GetList; before the first call it holds the enum's
' zero value.
Imports SellaVia.Common

''' <summary> FireProtectionType のフィルタークラス </summary>
Public Class FireProtectionFilter
    Inherits EnumFilter(Of FireProtectionType)
    Protected Sub New()
        For Each _val As Integer In [Enum].GetValues(GetType(FireProtectionType))
            _List.Add(CType(_val, FireProtectionType))
        Next
    End Sub

    ''' <summary> FireProtectionFilter インスタンスの取得 </summary>
    ''' <remarks>FireProtectionFilter オブジェクトのインスタンスを返します。</remarks>
    Public Shared Function GetInstance() As FireProtectionFilter
        locMutex.WaitOne()
        Try
            If locEnumFilter Is Nothing Then
                locEnumFilter = New FireProtectionFilter()
            End If
        Finally
            locMutex.ReleaseMutex()
        End Try

        Return CType(locEnumFilter, FireProtectionFilter)
    End Function

    Public Overrides Function GetList() As List(Of FireProtectionType)
        Dim position As HitPosition = CType(_ViewController.Model, HitPosition)

        ' Only the exact code "SWE" gets F90 here; "SWE HIT2" gets None here and is then set to
        ' F90 by the next test.
        If position.GeneralStatements.DesignCode = "SWE" Then
            _defaultValue = FireProtectionType.F90
        Else
            _defaultValue = FireProtectionType.None
        End If

        ' For these codes None is not offered and F90 is the default. For example, switching from
        ' "US HIT2" to "DIN" puts None back at index 0, ahead of the other values.
        If position.GeneralStatements.DesignCode = "DIN 1045-1 HIT2" Or position.GeneralStatements.DesignCode = "SIA 262 HIT2" Or position.GeneralStatements.DesignCode = "CZ HIT2" Or position.GeneralStatements.DesignCode = "CZ EC2 HIT2" Or position.GeneralStatements.DesignCode = "EC2 CZ HIT2" Or position.GeneralStatements.DesignCode = "BS HIT2" Or position.GeneralStatements.DesignCode = "PL HIT2" Or position.GeneralStatements.DesignCode = "A HIT2" Or position.GeneralStatements.DesignCode = "NL HIT2" Or position.GeneralStatements.DesignCode = "SWE HIT2" Or position.GeneralStatements.DesignCode = "SWE EC2 HIT2" Or position.GeneralStatements.DesignCode = "ETA HIT2" Or position.GeneralStatements.DesignCode = "US HIT2" Or position.GeneralStatements.DesignCode = "BEL HIT2" Then
            If _List.Contains(FireProtectionType.None) Then
                _List.Remove(FireProtectionType.None)
            End If
            _defaultValue = FireProtectionType.F90

        Else
            If Not _List.Contains(FireProtectionType.None) Then
                _List.Insert(0, FireProtectionType.None)
            End If
        End If

        Return _List
    End Function

    Public Overrides Function ToString() As String
        Return MyBase.ToString
    End Function
End Class
