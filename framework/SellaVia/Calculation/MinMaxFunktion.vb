Namespace Calculation

    ''' <summary>
    ''' The worst-case functions of the combinations. 010 imports the module; the envelope itself is
    ''' formed by FentaVan.Calculation.LoadCombination (Max, Min), so no member is called.
    ''' </summary>
    Public Module MinMaxFunktion
    End Module

End Namespace
