Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>Strings and images read from HIT.Printing.TenderSpecification.</summary>
    Friend Class TenderSpecification

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("HIT.Printing.TenderSpecification", GetType(TenderSpecification).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property Overall_Price() As String
            Get
                Return ResourceManager.GetString("Overall_Price", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Quantity_Unit() As String
            Get
                Return ResourceManager.GetString("Quantity_Unit", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Single_Price_Piece() As String
            Get
                Return ResourceManager.GetString("Single_Price_Piece", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Specification() As String
            Get
                Return ResourceManager.GetString("Specification", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property String1() As String
            Get
                Return ResourceManager.GetString("String1", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property String2() As String
            Get
                Return ResourceManager.GetString("String2", Culture)
            End Get
        End Property

    End Class

End Namespace
