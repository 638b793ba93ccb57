Imports HIT.Contract

''' <summary>
''' The catalogue data of an HT element, as HTElementProvider decodes it from the type name.
''' </summary>
Public Interface IHTDataElement
    Inherits IHitDataElement

    Property Prefix As String
    Property MainType As String
    Property HtType As Integer
    Property InsulatingWidth As EInsulatingWidth
    Property Tensionbars As Integer
    Property Shearbars As Integer
    Property Length As Double
    Property Height As Double
    Property TensionbarDiameter As Double
    Property ShearbarDiameter As Double
    Property ConcreteCover As Double
    Property Concrete As String
End Interface

''' <summary>
''' One place of a bar or bracket in the plan: x (a distance, as the arrangement tables give it),
''' y, and whether it is mirrored.
''' </summary>
Public Class PlanPosition
    Public Property XPosition As Double
    Public Property YPosition As Double
    Public Property Mirrored As Boolean
End Class
