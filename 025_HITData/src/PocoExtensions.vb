Imports System.Runtime.CompilerServices
Imports HIT.Data.Elements.Poco

''' <summary>
''' Extension methods, so a row can be written as resistance.AsPocoPredicateBuilder().
''' </summary>
Public Module PocoExtensions

    ''' <summary>A predicate builder that matches exactly this resistance row (element, height, concrete and resistances).</summary>
    <Extension>
    Public Function AsPocoPredicateBuilder(resistance As Hit2Resistance) As PocoPredicateBuilder
        ' Reads through Height and Diameter, so a row without either throws NullReferenceException
        ' before any builder is made.
        Dim diameter = resistance.Height.Diameter
        Dim properties = diameter.Properties
        ' Element data comes from the diameter and its Properties; height, concrete and the four
        ' resistances come from the row itself.
        Return New PocoPredicateBuilder With {
            .Prefix = properties.Prefix, .InsulatingWidth = properties.InsulatingWidth, .MainType = properties.MainType,
            .TB = properties.TB, .SB = properties.SB, .CSB = properties.CSB, .Length = properties.Length,
            .QsD = diameter.QsD, .ZsD = diameter.ZsD, .ExcludedHalve = diameter.ExcludedHalve, .QuartersExcluded = diameter.QuartersExcluded,
            .Height = resistance.Height.Height, .Concrete = resistance.Concrete,
            .M1 = resistance.M1, .M2 = resistance.M2, .V1 = resistance.V1, .V2 = resistance.V2}
    End Function

End Module
