Imports System.Globalization
Imports System.IO
Imports System.Xml.Linq

''' <summary>
''' The program's settings, by section and key. They are kept in memory and written by
''' <see cref="Save"/> to the file given to <see cref="Load"/>: an XML file whose root holds one
''' element per profile (the section name given to Load), each with its sections and values.
''' </summary>
Public NotInheritable Class Setting

    Private Shared ReadOnly s_lock As New Object
    Private Shared s_file As String
    Private Shared s_profile As String
    Private Shared s_values As Dictionary(Of String, Dictionary(Of String, String))

    Private Sub New()
    End Sub

    ''' <summary>The settings file used when Load is given an empty path: &lt;application data&gt;\&lt;program&gt;\&lt;program&gt;.cfg.</summary>
    Private Shared ReadOnly Property DefaultFile As String
        Get
            Dim program As String = If(Reflection.Assembly.GetEntryAssembly()?.GetName().Name, "SellaVia")
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), program, program & ".cfg")
        End Get
    End Property

    ''' <summary>Reads the profile <paramref name="section"/> of the settings file; an empty path means the default file.</summary>
    Public Shared Sub Load(file As String, section As String)
        SyncLock s_lock
            s_file = If(String.IsNullOrEmpty(file), DefaultFile, file)
            s_profile = section
            s_values = New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)
            If Not IO.File.Exists(s_file) Then Return
            Dim profile As XElement = XDocument.Load(s_file).Root.Elements("Profile").FirstOrDefault(Function(p) CStr(p.Attribute("name")) = section)
            If profile Is Nothing Then Return
            For Each sectionElement In profile.Elements("Section")
                Dim values = GetSection(CStr(sectionElement.Attribute("name")))
                For Each value In sectionElement.Elements("Value")
                    values(CStr(value.Attribute("key"))) = value.Value
                Next
            Next
        End SyncLock
    End Sub

    ''' <summary>Writes the settings into their file, keeping the file's other profiles.</summary>
    Public Shared Sub Save()
        SyncLock s_lock
            EnsureLoaded()
            Dim document As XDocument = If(IO.File.Exists(s_file), XDocument.Load(s_file), New XDocument(New XElement("Settings")))
            document.Root.Elements("Profile").Where(Function(p) CStr(p.Attribute("name")) = s_profile).Remove()
            document.Root.Add(New XElement("Profile", New XAttribute("name", s_profile),
                From section In s_values
                Select New XElement("Section", New XAttribute("name", section.Key),
                    From value In section.Value
                    Select New XElement("Value", New XAttribute("key", value.Key), value.Value))))
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(s_file)))
            document.Save(s_file)
        End SyncLock
    End Sub

    ''' <summary>The stored value converted to T, or <paramref name="defaultValue"/> when none is stored or it does not convert.</summary>
    Public Shared Function GetValue(Of T)(section As String, key As String, defaultValue As T) As T
        Dim text As String = Nothing
        SyncLock s_lock
            EnsureLoaded()
            If Not GetSection(section).TryGetValue(key, text) Then Return defaultValue
        End SyncLock
        Try
            Dim target As Type = If(Nullable.GetUnderlyingType(GetType(T)), GetType(T))
            If target Is GetType(Object) Then Return CType(CObj(text), T)
            If target.IsEnum Then Return CType([Enum].Parse(target, text, True), T)
            If target Is GetType(Double) OrElse target Is GetType(Single) OrElse target Is GetType(Decimal) Then
                ' Values are stored invariantly; a caller that stored its own current-culture text ("1,5") is read in that culture.
                Dim number As Double
                If Not Double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, number) Then number = Double.Parse(text, NumberStyles.Float, CultureInfo.CurrentCulture)
                Return CType(Convert.ChangeType(number, target, CultureInfo.InvariantCulture), T)
            End If
            Return CType(Convert.ChangeType(text, target, CultureInfo.InvariantCulture), T)
        Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is ArgumentException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            Return defaultValue
        End Try
    End Function

    ''' <summary>Stores the value as invariant text.</summary>
    Public Shared Sub SetValue(section As String, key As String, value As Object)
        SyncLock s_lock
            EnsureLoaded()
            GetSection(section)(key) = Convert.ToString(value, CultureInfo.InvariantCulture)
        End SyncLock
    End Sub

    ''' <summary>Stores the value under the key and a sub key, as the key "key/subKey".</summary>
    Public Shared Sub SetValue(section As String, key As String, subKey As String, value As Object)
        SetValue(section, key & "/" & subKey, value)
    End Sub

    Private Shared Sub EnsureLoaded()
        If s_values Is Nothing Then Load(String.Empty, "Default")
    End Sub

    Private Shared Function GetSection(name As String) As Dictionary(Of String, String)
        Dim values As Dictionary(Of String, String) = Nothing
        If Not s_values.TryGetValue(name, values) Then
            values = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            s_values.Add(name, values)
        End If
        Return values
    End Function

End Class
