Imports FentaVan.Calculation

Namespace Calculation

    ''' <summary>
    ''' A combination rule whose values come from its load case terms (Combination); Formular
    ''' names the same cases for display.
    ''' </summary>
    Public Class LoadCombinationObjectTree
        Inherits LoadCombination

        Public Sub New(formular As String, combination As ILoadCombination)
            Me.Formular = formular
            _Combination = combination
        End Sub

        Public ReadOnly Property Combination As ILoadCombination

    End Class

End Namespace
