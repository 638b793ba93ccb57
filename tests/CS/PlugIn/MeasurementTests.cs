/*
 * Checks unit formatting, parsing and the text view model under the invariant culture. The
 * constructor sets that culture on the current thread and Dispose restores the one found, since
 * xUnit builds one instance per test.
 */
using System;
using System.Globalization;
using System.Threading;
using HIT.PlugIn;
using HIT.PlugIn.ViewModel;
using SellaVia.Measurement;
using Xunit;

namespace HIT.Tests.PlugIn
{
    public class MeasurementTests : IDisposable
    {
        private readonly CultureInfo m_culture = Thread.CurrentThread.CurrentCulture;

        public MeasurementTests()
        {
            Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture;
        }

        public void Dispose()
        {
            Thread.CurrentThread.CurrentCulture = m_culture;
        }

        [Fact]
        public void EachLinearUnitHasItsOwnFormatAndOtherUnitsFallBackToTwoDecimals()
        {
            // The value is in metres: 1234.56789 m gives 123456.789 cm rounded to one decimal,
            // 48605.035 in and 4050.42 ft, the last with a group separator.
            Linear length = Linear.Create(1234.56789);

            Assert.Equal("1234.568", length.Format(Linear.m));
            Assert.Equal("123456.8", length.Format(Linear.cm));
            Assert.Equal("1234568", length.Format(Linear.mm));
            Assert.Equal("48605.035", length.Format(Linear.Inch));
            Assert.Equal("4,050.42", length.Format(Linear.Feet));
            // Other kinds are formatted through IMeasureable; the typed overload has no formatter for them.
            Pointload force = Pointload.Create(1.5);
            // Pointload's base is kN: 1.5 kN prints as 1500 N through the two-decimal fallback
            // with a thousands separator.
            Assert.Equal("1,500.00", ((IMeasureable)force).Format(Pointload.N));
            Assert.Throws<ArgumentNullException>(() => force.Format(Pointload.N));
        }

        [Fact]
        public void TextIsParsedIntoTheKindOfItsUnit()
        {
            // The unit written in the text wins over the unit that parses it, so 250 mm becomes
            // 0.25 m; text without a unit takes the parsing unit.
            var length = Assert.IsType<Linear>(Linear.m.Parse("250 mm"));
            Assert.Equal(0.25, length.GetValue("m"));
            var moment = Assert.IsType<LineMoment>(LineMoment.kNm_m.Parse("12.5"));
            Assert.Equal(12.5, moment.GetValue("kNm/m"));
            // Unreadable text gives the kind's default value; a kind without a branch is refused.
            Assert.Equal(0.0, Assert.IsType<Pointload>(Pointload.kN.Parse("abc")).GetValue("kN"));
            Assert.Throws<ArgumentException>(() => SpringStiffness.kN_m_m.Parse("1"));
        }

        [Fact]
        public void TextAndValueFollowEachOtherInTheChosenUnit()
        {
            var viewModel = new MeasurementTextViewModel { Unit = Linear.mm };
            Assert.Equal("mm", viewModel.HeaderUnit);

            viewModel.Text = "1500";
            Assert.Equal(1.5, Assert.IsType<Linear>(viewModel.Value).GetValue("m"));

            viewModel.Value = Linear.Create(0.25);
            Assert.Equal("250", viewModel.Text);

            // Changing the unit only rewrites the text; the stored 0.25 m stays and is shown as 25
            // cm.
            viewModel.Unit = Linear.cm;
            Assert.Equal("25", viewModel.Text);
            Assert.Equal("cm", viewModel.HeaderUnit);
            Assert.Equal(0.25, Assert.IsType<Linear>(viewModel.Value).GetValue("m"));
        }
    }
}
