Namespace UserInfo

    ''' <summary>The user a position was calculated for.</summary>
    <Serializable>
    Public Class User
        Public Property HasPlusTools As Boolean
    End Class

    Public Class UserFactory
        Public Function CreateNewUser() As User
            Return New User
        End Function
    End Class

    Public Module UserSettings

        ''' <summary>The value the user set in the settings section <paramref name="section"/>, else <paramref name="defaultValue"/>.</summary>
        Public Function GetIniValue(section As String, key As String, defaultValue As String) As String
            Return Setting.GetValue(section, key, defaultValue)
        End Function

    End Module

End Namespace
