''' <summary>A text for an enum member or a class, read back with <see cref="GetDescription"/>.</summary>
<AttributeUsage(AttributeTargets.All)>
Public NotInheritable Class DescriptionAttribute
    Inherits Attribute

    Public Sub New(description As String)
        Me.Description = description
    End Sub

    Public ReadOnly Property Description As String

    ''' <summary>
    ''' The description of an enum value's member, or of the object's class; Nothing when it has none.
    ''' </summary>
    Public Shared Function GetDescription(value As Object) As String
        If value Is Nothing Then Return Nothing
        Dim target As Reflection.MemberInfo = value.GetType()
        If TypeOf value Is [Enum] Then target = value.GetType().GetField(value.ToString())
        If target Is Nothing Then Return Nothing
        Return CType(Attribute.GetCustomAttribute(target, GetType(DescriptionAttribute)), DescriptionAttribute)?.Description
    End Function

End Class

''' <summary>An entry of a list or combo box: the text shown and the value behind it.</summary>
Public Class ValueListItem
    Public Property Text As String
    Public Property Value As Object

    Public Overrides Function ToString() As String
        Return Text
    End Function
End Class

''' <summary>Opens the user's mail program with a new message.</summary>
Public NotInheritable Class EMail

    Private Sub New()
    End Sub

    Public Shared Sub Start(address As String, Optional subject As String = Nothing)
        Dim mailTo As String = "mailto:" & address
        If Not String.IsNullOrEmpty(subject) Then mailTo &= "?subject=" & Uri.EscapeDataString(subject)
        Diagnostics.Process.Start(mailTo)
    End Sub

End Class
