/*
 * Opens the graphic-elements database over Jet OLE DB and hands the open connection to
 * ShearbarPartProvider; each test disposes the connection through using. GetParts returns a shear
 * bar as an ordered list that mixes straight lengths and arcs.
 */
using System;
using System.IO;
using System.Linq;
using HIT.Contract;
using HIT.Data.Graphic;
using JetOleDb;
using Xunit;

namespace HIT.Tests.Conversation
{
    /// <summary>ShearbarPartProvider on HITGraphicElements.mdb, with a connection the caller opens, as 015 uses it.</summary>
    public class ShearbarPartProviderTests
    {
        private static OleDbConnection OpenGraphicElements()
        {
            string file = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "HITGraphicElements.mdb");
            var connection = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + file + ";");
            connection.Open();
            return connection;
        }

        [Fact]
        public void GetPartsReadsTheShearBarsPartsInPositionOrder()
        {
            using (var connection = OpenGraphicElements())
            {
                var parts = new ShearbarPartProvider(connection, false, false, false).GetParts("MV", "HIT-QS-8-HP-45-A");

                var lengths = parts.OfType<IShearReinforcementPartLength>().ToList();
                // The three straight parts are 380, 100 and 380 long; the middle one is the leg
                // rotated by −45.
                Assert.Equal(new[] { 380.0, 100.0, 380.0 }, lengths.Select(p => p.Length));
                Assert.Equal(-45, lengths[1].Rotation);
                // Bends of radius 3d between the straight parts; bends and inclined leg are stainless.
                Assert.Equal(24.0, ((IShearReinforcementPartArc)parts[1]).Radius);
                // Five parts in order, straight–arc–straight–arc–straight, so the arcs sit at
                // indices 1 and 3.
                Assert.Equal(new[] { false, true, true, true, false }, parts.Select(p => p.IsStainlessSteel));
            }
        }

        [Fact]
        public void GetPartsOfAnXTypeReadsTheXTypesTable()
        {
            using (var connection = OpenGraphicElements())
            {
                // The lowercase type name still reaches the X-types table, whose inclined leg is
                // rotated +45 instead of −45.
                var parts = new ShearbarPartProvider(connection, false, false, false).GetParts("zvx", "HIT-QS-8-HP-45-A");

                Assert.Equal(45, ((IShearReinforcementPartLength)parts[2]).Rotation);
            }
        }
    }
}
