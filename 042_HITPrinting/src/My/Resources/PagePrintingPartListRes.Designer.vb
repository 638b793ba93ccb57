Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>Strings and images read from HIT.Printing.PagePrintingPartListRes.</summary>
    Friend Class PagePrintingPartListRes

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("HIT.Printing.PagePrintingPartListRes", GetType(PagePrintingPartListRes).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property Balconies() As String
            Get
                Return ResourceManager.GetString("Balconies", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description() As String
            Get
                Return ResourceManager.GetString("Description", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property NumberOf() As String
            Get
                Return ResourceManager.GetString("NumberOf", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property NumberPer() As String
            Get
                Return ResourceManager.GetString("NumberPer", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property PartsList() As String
            Get
                Return ResourceManager.GetString("PartsList", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Pos() As String
            Get
                Return ResourceManager.GetString("Pos", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property Position() As String
            Get
                Return ResourceManager.GetString("Position", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property QuantitySum() As String
            Get
                Return ResourceManager.GetString("QuantitySum", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property StockNo() As String
            Get
                Return ResourceManager.GetString("StockNo", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property TotalNumberOfBalconies() As String
            Get
                Return ResourceManager.GetString("TotalNumberOfBalconies", Culture)
            End Get
        End Property

    End Class

End Namespace
