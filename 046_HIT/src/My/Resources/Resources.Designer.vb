Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>The part's strings, read from HIT.Views.Resources.</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("HIT.Views.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property NoSolution() As String
            Get
                Return ResourceManager.GetString("NoSolution", Culture)
            End Get
        End Property

    End Module

End Namespace
