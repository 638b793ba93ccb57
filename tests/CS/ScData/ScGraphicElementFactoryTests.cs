/*
 * Checks the Sc type-name parser and the graphic element factory. ScTypeInfo splits a type name
 * into its figures or returns null. The factory, loaded by name, builds an element's bars and
 * anchors from the graphic database.
 */
using System;
using System.Linq;
using HIT.Contract;
using HIT.Contract.Sc;
using HIT.Data.Graphic.Sc;
using Xunit;

namespace HIT.Tests.ScData
{
    public class ScGraphicElementFactoryTests
    {
        [Fact]
        public void TypeInfo_ReadsTheScTypeName()
        {
            // The figures trace as follows: 2M22 gives two bars with thread 22, 0210 gives two
            // shear bars of diameter 10, and 25 gives a height of 250. The tension bar diameter of
            // 20 is not written in the name.
            var info = ScTypeInfo.FromElementName("HIT-SP SDV-2M22-0210-25");

            Assert.Equal(EInsulatingWidth.SP, info.InsulatingWidth);
            Assert.Equal("SDV", info.MainType);
            Assert.Equal(2, info.Tensionbars);
            Assert.Equal(22, info.MountingThread);
            Assert.Equal(20, info.TensionbarDiameter);
            Assert.Equal(2, info.Shearbars);
            Assert.Equal(10, info.ShearbarDiameter);
            Assert.Equal(250, info.Height);
        }

        [Fact]
        public void TypeInfo_RejectsANonScName()
        {
            // A name outside the Sc pattern, here an MV type, yields null instead of an exception.
            Assert.Null(ScTypeInfo.FromElementName("HIT-HP MV-0808-20-100"));
        }

        /// <summary>
        /// 015 HitGraphicDataBase creates the factory by this name; the bars come from Data\RENVAREX-SC.Graphic.mdb.
        /// </summary>
        [Fact]
        public void Factory_BuildsTheComponentsOfAnSmvElement()
        {
            ProgramProperties.DatabaseDirectory = AppDomain.CurrentDomain.BaseDirectory;
            // throwOnError makes a missing assembly or type fail here instead of giving null.
            var type = Type.GetType("HIT.Data.Graphic.Sc.ScGraphicElementFactory, HIT.Data.Graphic.Sc", throwOnError: true);
            var factory = (IScGraphicElementFactory)Activator.CreateInstance(type);

            Assert.True(factory.IsCorrectTypeString("HIT-HP SMV-2M16-0208-20"));
            var element = factory.Create("HIT-HP SMV-2M16-0208-20", null);

            Assert.Equal("HIT-HP SMV-2M16-0208-20", element.BaseInfo.Type);
            Assert.Equal(10, element.Items.Count);
            Assert.Equal(2, element.Items.OfType<IScPressureAnchor>().Count());
            Assert.Empty(element.Items.OfType<IScPressureBar>());

            var tension = element.Items.OfType<IScTensionBar>().First();
            Assert.Equal(new[] { 520.0, 160.0 }, tension.BarParts.Cast<IScReinforcementBarPartStraight>().Select(p => p.Length));
            Assert.True(tension.BarParts.Last().StainlessSteel);
            // The mixed int and double literals all widen to double, so the arrays compare element
            // by element.
            Assert.Equal(new[] { 90.0, -74, 173 }, new[] { tension.StartPosition.X, tension.StartPosition.Y, tension.StartPosition.Z });

            var shear = element.Items.OfType<IScShearReinforcementBar>().Last();
            var arc = Assert.IsAssignableFrom<IScReinforcementBarPartArc>(shear.BarParts[1]);
            Assert.Equal(32, arc.ArcRadius);
            Assert.Equal(8, arc.Diameter);
            Assert.Equal(new[] { 29.0 + 184 + 8, 24, 30 }, new[] { shear.StartPosition.X, shear.StartPosition.Y, shear.StartPosition.Z });

            var stirrup = element.Items.OfType<IScStirrupBar>().First();
            Assert.Equal(5, stirrup.BarParts.Count);
            var leg = (IScReinforcementBarPartStraight)stirrup.BarParts[0];
            // The first stirrup leg is a unit vector at 240 degrees from the X axis, since cos
            // 240° = -0.5 and sin 240° = -√3/2.
            Assert.Equal(-0.5, leg.Direction.X, 6);
            Assert.Equal(-Math.Sqrt(3) / 2, leg.Direction.Y, 6);
            Assert.Equal(new[] { 67.5, 110, 30 }, new[] { stirrup.StartPosition.X, stirrup.StartPosition.Y, stirrup.StartPosition.Z });
        }
    }
}
