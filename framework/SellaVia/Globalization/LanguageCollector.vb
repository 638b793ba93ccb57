Imports System.Drawing
Imports System.Globalization
Imports System.IO
Imports System.Resources
Imports System.Runtime.InteropServices

Namespace Globalization

    ''' <summary>A language the program offers, with the name to show for it.</summary>
    Public Class CultureInfoDisplayItem

        Public Sub New(culture As CultureInfo, displayName As String)
            Me.CultureInfo = culture
            Me.DisplayName = displayName
        End Sub

        Public ReadOnly Property CultureInfo As CultureInfo
        Public ReadOnly Property DisplayName As String

        Public Overrides Function ToString() As String
            Return DisplayName
        End Function

    End Class

    ''' <summary>Finds the languages the program has resources for.</summary>
    Public Class LanguageCollector

        Public Enum LanguageNameDisplay
            ShowNative
            NativeNames = ShowNative
        End Enum

        ''' <summary>
        ''' The program's neutral language and every culture with a satellite resource folder next
        ''' to the program, sorted by name; <paramref name="count"/> is their number.
        ''' </summary>
        Public Function GetLanguages(display As LanguageNameDisplay, <Out> ByRef count As Integer) As CultureInfoDisplayItem()
            Dim program As Reflection.Assembly = If(Reflection.Assembly.GetEntryAssembly(), Reflection.Assembly.GetExecutingAssembly())
            Dim cultures As New List(Of CultureInfo)
            Dim neutral = CType(Attribute.GetCustomAttribute(program, GetType(NeutralResourcesLanguageAttribute)), NeutralResourcesLanguageAttribute)
            If neutral IsNot Nothing Then cultures.Add(New CultureInfo(neutral.CultureName))
            Dim satelliteName As String = program.GetName().Name & ".resources.dll"
            For Each folder In Directory.GetDirectories(Path.GetDirectoryName(program.Location))
                If Not File.Exists(Path.Combine(folder, satelliteName)) Then Continue For
                Dim culture = CultureInfo.GetCultures(CultureTypes.AllCultures).FirstOrDefault(Function(c) String.Equals(c.Name, Path.GetFileName(folder), StringComparison.OrdinalIgnoreCase))
                If culture IsNot Nothing AndAlso Not cultures.Contains(culture) Then cultures.Add(culture)
            Next
            Dim items = cultures.Select(Function(c) New CultureInfoDisplayItem(c, c.NativeName)).OrderBy(Function(i) i.DisplayName).ToArray()
            count = items.Length
            Return items
        End Function

        ''' <summary>The flag of the culture's country (16 x 11), or Nothing when there is none for it.</summary>
        Public Function GetNationalFlag(culture As CultureInfo) As Image
            If culture Is Nothing OrElse culture.IsNeutralCulture OrElse culture.Name.Length = 0 Then Return Nothing
            Return Flags.Draw(New RegionInfo(culture.Name).TwoLetterISORegionName, 16, 11)
        End Function

    End Class

End Namespace
