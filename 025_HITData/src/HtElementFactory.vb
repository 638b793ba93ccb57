' Creates HT insulation elements whose length follows the insulating width and whose type string
' encodes width, type, height and length.
Imports HIT.Contract

Public NotInheritable Class HtElementFactory
    Public Function Create(type As Integer, width As EInsulatingWidth, height As Double) As IHTElement
        Dim element As New HTElement()
        element.MainType = "HT"
        element.h = height
        element.Length = CInt(IIf(width = EInsulatingWidth.HP, 100, 150))
        ' For example, width HP, type 1 and height 200 give length 100 and "HIT-HP HT1-20-010".
        element.Type = String.Format("HIT-{0} HT{1}-{2:00}-{3:000}", width, type, element.h / 10, element.Length / 10)
        Return element
    End Function

End Class
