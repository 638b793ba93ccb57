/*
 * Opens the catalogue database from the build output's Data folder as a temp copy and reads it
 * through PocoContext repositories over MdbHit2DatasetProvider's connection. The copy has a fixed
 * name and is overwritten on every call, so each context starts from the built catalogue.
 * MvxHp0905 builds the filter shared by the resistance and fallback tests, with only the height
 * left open. The expected numbers are rows of that catalogue.
 */
using System;
using System.IO;
using System.Linq;
using HIT.Contract;
using HIT.Data.Conversation;
using HIT.Data.Conversation.Repository;
using HIT.Data.Elements.Poco;
using Xunit;

namespace HIT.Tests.Conversation
{
    /// <summary>PocoContext over a copy of the built DIN catalogue file, opened as 036 and 025 open it.</summary>
    public class PocoContextTests
    {
        private static string CopyCatalogue()
        {
            string copy = Path.Combine(Path.GetTempPath(), "HIT2_DIN.Conversation.mdb");
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "HIT2_DIN.mdb"), copy, true);
            return copy;
        }

        private static PocoContext CreateContext() => new PocoContext(new MdbHit2DatasetProvider(CopyCatalogue()).Connection);

        private static PocoPredicateBuilder MvxHp0905(double height) => new PocoPredicateBuilder
        {
            MainType = "MVX", InsulatingWidth = EInsulatingWidth.HP, TB = 9, CSB = 5, Height = height, Concrete = "C25/30",
        };

        [Fact]
        public void PropertiesRepositoryListsTheCatalogueElementsWithTheirIds()
        {
            var properties = CreateContext().GetRepository<Hit2Properties>().ToList();

            // The single MVX/TB 9/HP row has Id 10; the resistance test reaches the same Id again
            // through the height and diameter links.
            Assert.Equal(12, properties.Count);
            var mvx0905 = Assert.Single(properties, p => p.MainType == "MVX" && p.TB == 9 && p.InsulatingWidth == EInsulatingWidth.HP);
            Assert.Equal(10, mvx0905.Id);
            Assert.Equal(5, mvx0905.CSB);
            Assert.Equal(1000, mvx0905.Length);
        }

        [Fact]
        public void ResistanceRepositorySelectsTheResistanceOfAnElementWithItsHeightDiameterAndProperties()
        {
            // The filter must match exactly one resistance row, or Assert.Single fails.
            var resistance = Assert.Single(CreateContext().GetPocoRepository<Hit2Resistance>().Select(MvxHp0905(150)));

            Assert.Equal(108142, resistance.Id);
            Assert.Equal("C25/30", resistance.Concrete);
            // Compared as one array, so the order M1, M2, V1, V2 matters.
            Assert.Equal(new[] { -23.1, -46.2, 83.6, 41.8 }, new[] { resistance.M1, resistance.M2, resistance.V1, resistance.V2 });
            Assert.True(resistance.Is1_3VRdStatisfied);
            // The row links upwards: height 150, then its diameter with ZsD 12, then the
            // properties row with Id 10.
            Assert.Equal(150, resistance.Height.Height);
            Assert.Equal(12, resistance.Height.Diameter.ZsD);
            Assert.Equal(10, resistance.Height.Diameter.Properties.Id);
        }

        [Fact]
        public void FallbackRepositoryReadsTheFallbackTableAndMarksItsRowsAsNotReachingAThirdOfVRd()
        {
            // ZVX is filtered by QsD rather than by TB and CSB.
            var builder = new PocoPredicateBuilder { MainType = "ZVX", InsulatingWidth = EInsulatingWidth.HP, QsD = 8, Height = 200, Concrete = "C25/30" };
            var repository = CreateContext().GetPocoRepository<Hit2Resistance>();

            var fallback = Assert.Single(repository.GetFallbackRepository().Select(builder));
            var main = Assert.Single(repository.Select(builder));

            Assert.Equal(33.4, fallback.V1);
            Assert.False(fallback.Is1_3VRdStatisfied);
            // A fallback row points to its element through ElementId, which equals the Id of the
            // main row's height entry.
            Assert.Equal(main.Height.Id, fallback.ElementId);
            Assert.Equal(100.3, main.V1);
            // MVX elements have no fallback rows.
            Assert.Null(repository.GetFallbackRepository().Select(MvxHp0905(150)));
        }

        [Fact]
        public void GetUserTableNamesListsTheCatalogueTablesWithoutTheOptionalHtTables()
        {
            // Table names come straight from the connection, without a PocoContext.
            var tables = new MdbHit2DatasetProvider(CopyCatalogue()).Connection.GetUserTableNames();

            Assert.Contains("TAB_ELEMENT_RESISTANCE_FALLBACK", tables);
            Assert.DoesNotContain("TAB_HT_PROPERTIES", tables);
        }
    }
}
