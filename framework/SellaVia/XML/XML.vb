Imports System.Globalization
Imports System.Runtime.CompilerServices
Imports System.Security
Imports System.Text
Imports System.Xml

''' <summary>
''' Helpers for the program's XML: a value is written as an element with attributes, e.g.
''' ValueString("Count", "3") gives &lt;Count value="3" /&gt;, and read back from an attribute.
''' Numbers are text of the current culture, as the writers format them.
''' </summary>
Public Module XML

    ''' <summary>
    ''' An empty element <paramref name="name"/>: with one value, that value in the attribute
    ''' "value"; with more, pairs of attribute name and value.
    ''' </summary>
    Public Function ValueString(name As String, ParamArray values As String()) As String
        Dim builder As New StringBuilder("<" & name)
        If values.Length = 1 Then
            builder.Append(" value=""").Append(SecurityElement.Escape(values(0))).Append(""""c)
        Else
            For i As Integer = 0 To values.Length - 2 Step 2
                builder.Append(" "c).Append(values(i)).Append("=""").Append(SecurityElement.Escape(values(i + 1))).Append(""""c)
            Next
        End If
        Return builder.Append(" />").ToString()
    End Function

    ''' <summary>
    ''' The attribute of the node converted to T, or <paramref name="defaultValue"/> when the node
    ''' or the attribute is missing, or the attribute is empty and T is not String.
    ''' </summary>
    <Extension>
    Public Function GetAttributes(Of T)(node As XmlNode, attribute As String, Optional defaultValue As T = Nothing) As T
        Dim text As String = node?.Attributes?(attribute)?.Value
        If text Is Nothing OrElse (text.Length = 0 AndAlso GetType(T) IsNot GetType(String)) Then Return defaultValue
        Dim target As Type = If(Nullable.GetUnderlyingType(GetType(T)), GetType(T))
        If target Is GetType(Object) Then Return CType(CObj(text), T)
        If target.IsEnum Then Return CType([Enum].Parse(target, text, True), T)
        Return CType(Convert.ChangeType(text, target, CultureInfo.CurrentCulture), T)
    End Function

    ''' <summary>The attribute of the node as a member of the enum T, or <paramref name="defaultValue"/> when the node or the attribute is missing or empty.</summary>
    <Extension>
    Public Function ParseEnum(Of T As Structure)(node As XmlNode, attribute As String, Optional defaultValue As T = Nothing) As T
        Dim text As String = node?.Attributes?(attribute)?.Value
        If String.IsNullOrEmpty(text) Then Return defaultValue
        Return CType([Enum].Parse(GetType(T), text, True), T)
    End Function

    ''' <summary>The attribute of the child <paramref name="child"/> as a member of the enum T.</summary>
    <Extension>
    Public Function ParseEnum(Of T As Structure)(node As XmlNode, child As String, attribute As String, defaultValue As T) As T
        Return ParseEnum(node?.SelectSingleNode(child), attribute, defaultValue)
    End Function

    ''' <summary>The text without the characters XML 1.0 does not allow.</summary>
    Public Function RemoveNotAllowXMLChars(text As String) As String
        If text Is Nothing Then Return Nothing
        Return New String(text.Where(Function(c) XmlConvert.IsXmlChar(c) OrElse Char.IsSurrogate(c)).ToArray())
    End Function

End Module
