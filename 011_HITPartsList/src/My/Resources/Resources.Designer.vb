Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>The part's strings, read from HIT.PartsList.Resources.</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("HIT.PartsList.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property Finish() As String
            Get
                Return ResourceManager.GetString("Finish", Culture)
            End Get
        End Property

        Friend ReadOnly Property NextString() As String
            Get
                Return ResourceManager.GetString("NextString", Culture)
            End Get
        End Property

        Friend ReadOnly Property Positions() As String
            Get
                Return ResourceManager.GetString("Positions", Culture)
            End Get
        End Property

    End Module

End Namespace
