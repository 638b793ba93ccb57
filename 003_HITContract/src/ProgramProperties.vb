Imports SellaVia.Measurement

''' <summary>
''' The start switches of the program. The defaults describe a normal local interactive start:
''' settings are loaded and the software registration is checked.
''' </summary>
Public NotInheritable Class ProgramProperties

    Private Sub New()
    End Sub

    Public Shared Property ProgramMode As EProgramMode = EProgramMode.Normal

    ''' <summary>Folder that holds the Data folder with the databases.</summary>
    Public Shared Property DatabaseDirectory As String = String.Empty

    ''' <summary>Folder of the custom element databases (027).</summary>
    Public Shared Property CustomDatabaseDirectory As String = String.Empty

    Public Shared Property StartWithSettings As Boolean = True

    ''' <summary>The software registration is always checked.</summary>
    Public Shared ReadOnly Property StartWithSoftReg As Boolean
        Get
            Return True
        End Get
    End Property

    Public Shared Property StartWithoutRemoteProtocol As Boolean = False
    Public Shared Property StartWithHelp As Boolean = False
    Public Shared Property StartWithLayout As Boolean = True
    Public Shared Property StartWithUpdateCheck As Boolean = True
    Public Shared Property HeightOffsetAllowed As Boolean = True

    ''' <summary>Culture names offered in the language lists.</summary>
    Public Shared ReadOnly Property UI_Languages As New List(Of String) From {"de-DE", "en-GB", "en-US", "fr-FR", "nl-NL", "pl-PL", "cs-CZ"}

    ''' <summary>How the FEM models place the bearing: with an offset, and whether it is set by hand.</summary>
    Public Shared ReadOnly Property FEM_with_Offset As New FemOffset()

    Public Class FemOffset
        Public Property UseOffset As Boolean = False
        Public Property UseManualOffset As Boolean = False
        Public Property ManualOffset As Linear = Linear.Create()
    End Class

End Class
