Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>Strings and images read from HIT.Printing.PagePrintingFemResult.</summary>
    Friend Class PagePrintingFemResult

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("HIT.Printing.PagePrintingFemResult", GetType(PagePrintingFemResult).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property Bearing() As String
            Get
                Return ResourceManager.GetString("Bearing", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property ExtremeValues_TableHeader() As String
            Get
                Return ResourceManager.GetString("ExtremeValues_TableHeader", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Max() As String
            Get
                Return ResourceManager.GetString("Max", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Min() As String
            Get
                Return ResourceManager.GetString("Min", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Node() As String
            Get
                Return ResourceManager.GetString("Node", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property ValuePerNode_TableHeader() As String
            Get
                Return ResourceManager.GetString("ValuePerNode_TableHeader", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property ValuesForLoadCase_TableHeader() As String
            Get
                Return ResourceManager.GetString("ValuesForLoadCase_TableHeader", Culture)
            End Get
        End Property

    End Class

End Namespace
