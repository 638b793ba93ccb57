Imports HIT.Contract

Partial Public Class HitFileXmlConverter
    <System.Obsolete("Sollte nicht statisch sein")> _
    Protected Shared TSW As HITTraceSwitch
    Private _OuterXml As String = String.Empty
    Private _FileName As String = String.Empty
#Region "API Decls:"
    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal lSize As Integer, ByVal lpFileName As String) As Integer
#End Region
#Region "INI Files"
    Protected Shared Version As Integer
    Protected Shared VersionRel As Integer 'Revisionsnummer
    Protected Shared Function GetFileValue(ByVal MainKey As String, ByVal KeyName As String, ByVal DefaultStr As String, ByVal FileName As String) As String
        Return GetFileValue(Of String)(MainKey, KeyName, DefaultStr, FileName)
    End Function
    Protected Shared Function GetFileValue(Of T)(ByVal MainKey As String, ByVal KeyName As String, ByVal DefaultStr As String, ByVal FileName As String) As T
        'Funktioniert mit Windows 95 - 95
        Dim strInhalt As String = New String(" "c, 300)
        Dim lSize As Integer
        strInhalt = Space(300)
        'Abspeichern der Daten aus dem Windows.ini
        Dim str As String
        lSize = GetPrivateProfileString(MainKey, KeyName, DefaultStr, strInhalt, 300, FileName)
        Select Case lSize
            Case Is > 0
                'Inhalt zurück geben
                str = StripTerminator(strInhalt)
                str = str.Trim
            Case Else
                str = DefaultStr
        End Select
        ' Numbers are read with "." as the decimal point whatever the program's culture (under de-DE "4.2" would read as 42).
        If GetType(T) Is GetType(Single) Or GetType(T) Is GetType(Double) Or GetType(T) Is GetType(Decimal) Then Return CType(Convert.ChangeType(str.Replace(","c, "."c), GetType(T), System.Globalization.CultureInfo.InvariantCulture), T)
        Return CType(CObj(str), T)
    End Function
    Private Shared Function StripTerminator(ByVal strString As String) As String
        Dim intZeroPos As Integer
        intZeroPos = strString.IndexOf(Convert.ToChar(0))
        If intZeroPos > 0 Then
            StripTerminator = Left(strString, intZeroPos)
        Else
            StripTerminator = strString
        End If
    End Function
#End Region
End Class
