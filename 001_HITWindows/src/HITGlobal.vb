' Holds application-wide shared values: a version string taken from the entry assembly's
' description attribute, the startup folder with a trailing backslash, and a product name built
' from the version.
Imports HIT.Project
Imports HIT.Views
Imports HIT.Contract

Public Class HITGlobal
#Region "Private"

#End Region
#Region " Own Public Members "

    ''' <summary>
    ''' Element 0 of the attribute array is cast directly, so the entry assembly must carry an
    ''' AssemblyDescriptionAttribute.
    ''' </summary>
    Public Shared Version As String = DirectCast(System.Reflection.Assembly.GetEntryAssembly.GetCustomAttributes(GetType(System.Reflection.AssemblyDescriptionAttribute), False)(0), System.Reflection.AssemblyDescriptionAttribute).Description
    Public Shared StartupPath As String = Application.StartupPath & "\"

#End Region

#Region " Own Public Methods "

    Shared Function ProductName() As String
        ProductName = "HIT Version " & HIT.Windows.HITGlobal.Version
    End Function

#End Region

End Class
