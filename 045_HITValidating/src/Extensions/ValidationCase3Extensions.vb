Imports System.Runtime.CompilerServices
Imports HIT.Contract
Imports HIT.Validating.Extensions

Namespace Extensions
    Public Module ValidationCase3Extensions
        ''' <summary>
        ''' Checks whether the element is mulitple in y-oriantaion
        ''' </summary>
        ''' <param name="element"></param>
        ''' <returns></returns>
        ''' <remarks>a multiple element in y-orientation is considered as zv without any compound shear blocks</remarks>
        <Extension()>
        Public Function IsMultipleY(element As IHitElement) As Boolean

            ' Only IHit2Element qualifies. Other elements are never multiple in y, even if their
            ' type string matches.
            Return If(TypeOf element Is IHit2Element, element.IsZv00(), False)

        End Function
    End Module
End Namespace
