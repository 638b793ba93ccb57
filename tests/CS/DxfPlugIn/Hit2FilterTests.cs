/*
 * Loads the catalogue records of HIT2_DIN.mdb and wraps each one as a Hit2Element with the values
 * 30 and "DIN". The tests then filter these elements with Hit2Filter.Match. CreateFilter supplies
 * a fresh filter each time, and every test enables only the conditions it checks. The last test
 * skips the database and builds one element from a PocoPredicateBuilder, to check its derived load
 * range and name.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using HIT.Data.Elements.Poco;
using HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Elements;
using HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Filters;
using Xunit;

namespace HIT.Tests.DxfPlugIn
{
    /// <summary>
    /// The HIT tab of the DXF plug-in: catalogue records of the built DIN file turned into elements (cover 30)
    /// and filtered as the tab filters them. The conditions are set by hand: their choice lists are WPF views.
    /// </summary>
    public class Hit2FilterTests
    {
        private static List<Hit2Element> LoadElements()
        {
            // The query reads a copy in the temp folder, overwritten on each call, so the file
            // under Data stays as it is.
            string copy = Path.Combine(Path.GetTempPath(), "HIT2_DIN.DxfPlugIn.mdb");
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "HIT2_DIN.mdb"), copy, true);
            // .Result blocks until the asynchronous query finishes. A query exception arrives
            // wrapped in an AggregateException.
            return PocoPredicateProvider.QueryDataBaseAsync(copy).Result.Select(r => new Hit2Element(r, 30, "DIN")).ToList();
        }

        private static Hit2Filter CreateFilter(bool xEnabled)
        {
            // Only IsXEnabled differs between calls. RegExCondition is not set here, and the first
            // test uses the one the filter already holds.
            return new Hit2Filter
            {
                IsXEnabled = xEnabled,
                MainTypeCondition = new FilterCondition(),
                InsulatingWidthCondition = new FilterCondition(),
                LoadRangeCondition = new FilterCondition(),
                HeightCondition = new LinearFilterCondition(),
                LengthCondition = new LinearFilterCondition(),
            };
        }

        [Fact]
        public void CatalogueRecordsBecomeNamedElementsThatTheMainTypeAndTextSearchSelect()
        {
            var elements = LoadElements();
            var filter = CreateFilter(true);
            filter.MainTypeCondition.SelectedItem = "MVX";
            filter.MainTypeCondition.IsEnabled = true;
            filter.RegExCondition.RegExPattern = "^HIT-SP ";
            filter.RegExCondition.IsEnabled = true;

            var names = elements.Where(filter.Match).Select(e => e.Name).ToList();

            Assert.NotEmpty(names);
            // Every match has MVX after the "HIT-SP " prefix, a tension bar count of the form 0d
            // and two digits for height, then 100 and cover 30.
            Assert.All(names, n => Assert.Matches(@"^HIT-SP MVX-0\d05-\d\d-100-30$", n));
            // Checks the HP insulating width directly on the elements, independent of the filter.
            Assert.Contains(elements, e => e.MainType == "MVX" && e.InsulatingWidth == HIT.Contract.EInsulatingWidth.HP);
        }

        [Fact]
        public void WithoutXOnlyTypesWithoutXPassAndWithXOnlyXAndShearTypes()
        {
            var elements = LoadElements();

            var withoutX = elements.Where(CreateFilter(false).Match).Select(e => e.MainType).Distinct().OrderBy(t => t);
            var withX = elements.Where(CreateFilter(true).Match).Select(e => e.MainType).Distinct().OrderBy(t => t);

            // Without X, only DD and MV pass. With X, MV drops out and MVX, ZDX and ZVX pass. DD
            // passes both ways. OrderBy makes the comparison independent of record order.
            Assert.Equal(new[] { "DD", "MV" }, withoutX);
            Assert.Equal(new[] { "DD", "MVX", "ZDX", "ZVX" }, withX);
        }

        [Fact]
        public void AnInsulatingWidthTickedBeforeAChoiceSelectsNothingUntilOneIsChosen()
        {
            var elements = LoadElements();
            var filter = CreateFilter(false);
            filter.InsulatingWidthCondition.IsEnabled = true;

            // An enabled condition with no selected item rejects every element.
            Assert.Empty(elements.Where(filter.Match));

            filter.InsulatingWidthCondition.SelectedItem = HIT.Contract.EInsulatingWidth.HP;
            var chosen = elements.Where(filter.Match).ToList();
            Assert.NotEmpty(chosen);
            Assert.All(chosen, e => Assert.Equal(HIT.Contract.EInsulatingWidth.HP, e.InsulatingWidth));
        }

        [Fact]
        public void LoadRangeIsTheBarCountPairPerMetre()
        {
            // TB 4 and CSB 3 over a length of 500 mm give 8 and 6 bars per metre.
            var builder = new PocoPredicateBuilder { Prefix = "HIT", InsulatingWidth = HIT.Contract.EInsulatingWidth.HP, MainType = "MV", TB = 4, SB = 0, CSB = 3, Length = 500, QsD = 8, ZsD = 10, Height = 150 };

            var element = new Hit2Element(builder, 30, "DIN");

            // 8 and 6 per metre written as two digits each give "0806".
            Assert.Equal("0806", element.LoadRange);
            // The name keeps the raw counts "0403" and the length as "050".
            Assert.Equal("HIT-HP MV-0403-18-050-30", element.Name);
        }
    }
}
