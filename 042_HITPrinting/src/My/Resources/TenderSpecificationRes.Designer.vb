Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>Strings and images read from HIT.Printing.TenderSpecificationRes.</summary>
    Friend Class TenderSpecificationRes

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("HIT.Printing.TenderSpecificationRes", GetType(TenderSpecificationRes).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property TenderSpecification() As String
            Get
                Return ResourceManager.GetString("TenderSpecification", Culture)
            End Get
        End Property

    End Class

End Namespace
