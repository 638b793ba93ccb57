using System;
using System.IO;
using System.Linq;
using HIT.Contract;
using HIT.Data;
using Xunit;

namespace HIT.Tests.Search
{
    public class SearchFactoryTests
    {
        // The DIN catalogue file that data/HitData.targets builds beside the tests, with the connection string 025 gives the search.
        private static readonly string ConnectionString = ConnectionStringFactories.Access.GetConnectionString(
            Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "HIT2_DIN.mdb"));

        [Fact]
        public void HitSearchFindsTheMvxRowsOfAnElementAndNoneOfAnAbsentHeight()
        {
            var search = SearchFactory.CreateHitSearch(ConnectionString);

            // MVX, HP, 150 mm less cover, C25/30: the 8- and 9-bar variants, fewer bars first (data/Catalogue.sql).
            var found = search.GetResistancesMvx("C25/30", EInsulatingWidth.HP, 150, 1000, -30, 0, 0, 50).ToList();
            var absent = search.GetResistancesMvx("C25/30", EInsulatingWidth.HP, 155, 1000, -30, 0, 0, 50).ToList();

            Assert.Equal(new[] { 8, 9 }, found.Select(r => r.Tb));
            Assert.All(found, r => Assert.Equal(("MVX", 150.0), (r.MainType, r.Height)));
            Assert.Equal((-20.6, -41.1, 83.6, 41.8), (found[0].M1, found[0].M2, found[0].V1, found[0].V2));
            Assert.Empty(absent);
        }

        [Fact]
        public void HitSearchByLoadsOffersNoMvxThatFailsItsOwnRule()
        {
            var search = SearchFactory.CreateHitSearch(ConnectionString);

            // MVX at 150 mm carries at most 48.7 kNm/m (data/Catalogue.sql): none carries a hogging moment of 100.
            var found = search.GetResistances("C25/30", 150, 1000, -100, -100, 0, 0, "MVX");

            Assert.Empty(found);
        }

        [Fact]
        public void ScSectionBSearchInterpolatesBetweenSectionsAAndB4()
        {
            var search = SearchFactory.CreateScSearch(ConnectionString);

            // Element height 200 (row 133 with thread M16), C25/30: the load's moment/shear ratio 10/40 lies above
            // section B4's (7.5/51.3), so the limits run on the line from A (85.5 kN, -12.4 kNm) towards B4.
            var found = search.GetResistanceBySectionBOnly(200, "C25/30", EInsulatingWidth.HP, 40, -10, 0).ToList();

            var smv = Assert.Single(found);
            Assert.Equal("HIT-HP SMV-2M16-0210-20", smv.ElementName);
            Assert.Equal(40.35, smv.Section.Vrd, 2);
            Assert.Equal(-10.09, smv.Section.Mrd_Minus, 2);
            Assert.Equal(0, smv.Section.Mrd_Plus);
        }
    }
}
