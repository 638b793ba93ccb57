Imports System.Globalization
Imports System.Threading
Imports SellaVia.Measurement

Namespace Measurement

    ''' <summary>
    ''' xUnit creates a new instance for each test, so the constructor and Dispose bracket every
    ''' single test with the culture switch.
    ''' </summary>
    Public Class MeasurementTests
        Implements IDisposable

        ''' <summary>
        ''' Field initialisers run before the constructor body, so this keeps the caller's culture
        ''' from before the switch to the invariant one.
        ''' </summary>
        Private ReadOnly _culture As CultureInfo = Thread.CurrentThread.CurrentCulture

        Public Sub New()
            ' With the invariant culture, "." is the decimal separator and "," the thousands
            ' separator, which the parse and format tests below depend on.
            Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Thread.CurrentThread.CurrentCulture = _culture
        End Sub

        <Fact>
        Public Sub Conversions_use_the_physical_factors()
            ' The inch, foot and yard factors are exact, so nine decimals hold. The other checks
            ' use fewer decimals where the pound-force factor 4.448222 N is itself rounded.
            Assert.Equal(25.4, Linear.Convert(1, Linear.Inch, Linear.mm), 9)
            Assert.Equal(0.3048, Linear.Convert(1, Linear.Feet, Linear.m), 9)
            Assert.Equal(91.44, Linear.Convert(1, Linear.Yard, Linear.cm), 9)
            Assert.Equal(14.5939, Lineload.Convert(1, Lineload.kip_ft, Lineload.kN_m), 4)
            ' 1000 lbf/inch = 4448.222 N / 0.0254 m = 175126.8 N/m, which is 175.1268 kN/m.
            Assert.Equal(175.1268, Lineload.Convert(1000, Lineload.lbf_inch, Lineload.kN_m), 4)
            ' 25 N/cm = 2500 N/m = 2.5 kN/m.
            Assert.Equal(2.5, Lineload.Convert(25, Lineload.N_cm, Lineload.kN_m), 9)
            Assert.Equal(4.448222, Pointload.Convert(1, Pointload.lbf, Pointload.N), 6)
            Assert.Equal(4.448222, Pointload.Convert(1, Pointload.kip, Pointload.kN), 6)
            Assert.Equal(1000000.0, PointMoment.Convert(1, PointMoment.kNm, PointMoment.Nmm), 6)
            ' A lbf·ft per ft reduces to one lbf, 4.448222 Nm/m, so 1000 of them give 4.448222
            ' kNm/m.
            Assert.Equal(4.448222, LineMoment.Convert(1000, LineMoment.lbfft_ft, LineMoment.kNm_m), 6)
            Assert.Equal(0.04788026, Distributedload.Convert(1, Distributedload.psf, Distributedload.kN_m2), 8)
            Assert.Equal(6.894757, Distributedload.Convert(1, Distributedload.ksi, Distributedload.MN_m2), 6)
            ' One kip per ft per ft is 4448.222 N / (0.3048 m)² = 47880.26 N/m/m, which is
            ' 47.88026 kN/m/m.
            Assert.Equal(47.88026, SpringStiffness.Convert(1, SpringStiffness.kip_ft_ft, SpringStiffness.kN_m_m), 5)
            Assert.Equal(254.8643, TorsionalStiffness.Convert(1, TorsionalStiffness.kipft_deg_ft, TorsionalStiffness.kNm_rad_m), 4)
        End Sub

        <Fact>
        Public Sub A_value_keeps_its_magnitude_in_every_unit()
            ' The indexer reads the value in a unit, and ValueSI reads it in metres. The Value
            ' setter replaces the magnitude: 10 inch becomes 254 mm. The sum 254 mm + 746 mm gives
            ' exactly 1 m.
            Dim l = Linear.Create(250, Linear.mm)
            Assert.Equal(25.0, l(Linear.cm))
            Assert.Equal(0.25, l.ValueSI)
            l.Value(Linear.Inch) = 10
            Assert.Equal(254.0, l.Value(Linear.mm))
            Assert.Equal(25.4, l.GetValue("cm"))
            Assert.Equal(Linear.Create(1, Linear.m).ValueSI, (l + Linear.Create(746, Linear.mm)).ValueSI, 12)
        End Sub

        ''' <summary>NumEdit converts its limits through the one public static Convert it finds on the quantity.</summary>
        <Fact>
        Public Sub NumEdit_finds_a_single_Convert_by_reflection()
            ' GetMethod throws AmbiguousMatchException when more than one public static Convert
            ' matches, so a second overload on Lineload or its bases makes this test fail. The
            ' call passes Nothing as the target because the method is static.
            Dim m = GetType(Lineload).GetMethod("Convert", Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.FlattenHierarchy)
            Assert.Equal(14.5939, CDbl(m.Invoke(Nothing, New Object() {1.0, Lineload.kip_ft, Lineload.kN_m})), 4)
        End Sub

        <Fact>
        Public Sub Parse_then_format_gives_the_text_back()
            ' Each text is parsed and then formatted in the same unit with its symbol (the True
            ' argument). The joined results must match the input exactly, which relies on the
            ' invariant culture.
            Dim texts = New String() {"12.5 cm", "3 ft", "2.25 kN/m", "7.5 kip", "1.2 kNm", "0.75 kNm/m", "50 psf", "314 mm²", "90 °"}
            Dim results = New List(Of String)
            Dim lin As Linear = Nothing : Assert.True(Linear.TryParse(texts(0), lin)) : results.Add(lin.ToString(Linear.cm, True))
            Dim ft As Linear = Nothing : Assert.True(Linear.TryParse(texts(1), ft)) : results.Add(ft.ToString(Linear.Feet, True))
            Dim ll As Lineload = Nothing : Assert.True(Lineload.TryParse(texts(2), ll)) : results.Add(ll.ToString(Lineload.kN_m, True))
            Dim pl As Pointload = Nothing : Assert.True(Pointload.TryParse(texts(3), pl)) : results.Add(pl.ToString(Pointload.kip, True))
            Dim pm As PointMoment = Nothing : Assert.True(PointMoment.TryParse(texts(4), pm)) : results.Add(pm.ToString(PointMoment.kNm, True))
            Dim lm As LineMoment = Nothing : Assert.True(LineMoment.TryParse(texts(5), lm)) : results.Add(lm.ToString(LineMoment.kNm_m, True))
            Dim dl As Distributedload = Nothing : Assert.True(Distributedload.TryParse(texts(6), dl)) : results.Add(dl.ToString(Distributedload.psf, True))
            Dim su As Surface = Nothing : Assert.True(Surface.TryParse(texts(7), su)) : results.Add(su.ToString(Surface.mm2, True))
            Dim dg As Degree = Nothing : Assert.True(Degree.TryParse(texts(8), dg)) : results.Add(dg.ToString(Degree.DEG, True))
            Assert.Equal(texts, results.ToArray())
            ' The plain ToString gives the base unit and reads back to the same value.
            Dim again As Linear = Nothing
            ' The plain ToString carries no chosen unit, yet its text must parse back to the same
            ' SI value.
            Assert.True(Linear.TryParse(ft.ToString(), again))
            Assert.Equal(ft.ValueSI, again.ValueSI)
        End Sub

        <Fact>
        Public Sub Converter_reads_plain_numbers_in_the_unit_and_converts_other_symbols()
            ' A bare number is read in the given unit. A symbol such as inch is converted into it:
            ' 1 inch = 2.54 cm. The comma in "1,500" is a thousands separator under the invariant
            ' culture.
            Assert.Equal(12.5, MeasurementConverter.Parse("12.5", Linear.cm))
            Assert.Equal(2.54, MeasurementConverter.Parse("1 inch", Linear.cm), 9)
            Assert.Equal(1500.0, MeasurementConverter.Parse("1,500 N", Pointload.N))
        End Sub

        <Fact>
        Public Sub TryParse_refuses_text_that_is_not_a_value()
            Dim lin As Linear = Nothing
            ' A Linear needs a length symbol, so the bare "12" and the force unit "kN" are
            ' refused. The Assert.Null below shows the failed attempts leave lin as Nothing.
            Assert.False(Linear.TryParse("abc cm", lin))
            Assert.False(Linear.TryParse("12", lin))
            Assert.False(Linear.TryParse("12 kN", lin))
            Assert.False(Linear.TryParse("", lin))
            Assert.Null(lin)
            Dim v As Double
            ' Expressions, NaN and a symbol of another quantity are all refused. Parse reports the
            ' same kind of input by throwing FormatException instead of returning False.
            Assert.False(MeasurementConverter.TryParse("2+3", Linear.mm, v))
            Assert.False(MeasurementConverter.TryParse("NaN", Linear.mm, v))
            Assert.False(MeasurementConverter.TryParse("5 kN/m", Linear.mm, v))
            Assert.Throws(Of FormatException)(Function() MeasurementConverter.Parse("x", Linear.mm))
        End Sub

        <Fact>
        Public Sub SetRoundedValue_keeps_three_decimals_in_the_given_unit()
            Dim l = Linear.Create()
            ' Rounding happens in the unit passed in: 12.34567 cm becomes 12.346 cm.
            l.SetRoundedValue(12.34567, Linear.cm)
            Assert.Equal(12.346, l(Linear.cm))
            ' Here the three decimals are in metres, so -0.0125 m is kept as -0.013 m and reads as
            ' -13 mm.
            l.SetRoundedValue(-0.0125, Linear.m)
            Assert.Equal(-13.0, l(Linear.mm))
        End Sub

        ''' <summary>The graphic controller finds the point unit by the line unit's symbol before "/".</summary>
        <Fact>
        Public Sub Every_line_unit_has_a_point_unit_of_its_symbol_prefix()
            ' The point unit is looked up by the text before "/", for example "kN/m" gives "kN". A
            ' symbol without "/" makes IndexOf return -1, and Substring then throws.
            For Each u In Lineload.GetUnits()
                Assert.NotNull(Pointload.GetUnit(u.Symbol.Substring(0, u.Symbol.IndexOf("/"))))
            Next
            For Each u In LineMoment.GetUnits()
                Assert.NotNull(PointMoment.GetUnit(u.Symbol.Substring(0, u.Symbol.IndexOf("/"))))
            Next
        End Sub
    End Class

End Namespace
