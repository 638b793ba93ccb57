/*
 * GetElement of StrictNameHitDataElementFactory parses a type name into an IHit2DataElement. The
 * tests check the decoded fields, and that an unknown name gives null.
 */
using HIT.Contract;
using HIT.Data.Elements.Factories;
using Xunit;

namespace HIT.Tests.Elements
{
    public class ElementNameTests
    {
        [Fact]
        public void GetElement_DecodesAHit2TypeName()
        {
            var element = (IHit2DataElement)new StrictNameHitDataElementFactory().GetElement("HIT-SP MVX-0805-20-100-35");

            Assert.Equal("MVX", element.MainType);
            Assert.Equal(EInsulatingWidth.SP, element.InsulatingWidth);
            Assert.Equal(8, element.Tensionbars);
            Assert.Equal(5, element.CompoundShearBrackets);
            // "20" in the name decodes to a height of 200, and "100" to a length of 1000.
            Assert.Equal(200, element.Height);
            Assert.Equal(1000, element.Length);
            Assert.Equal(35, element.ConcreteCover);
            // The diameter 12 is not in the name but comes with the decoded element.
            Assert.Equal(12, element.TensionbarDiameter);
        }

        [Fact]
        public void GetElement_DecodesAShearBarNameWithoutTheOptionalShearBarDiameter()
        {
            var element = (IHit2DataElement)new StrictNameHitDataElementFactory().GetElement("HIT-HP ZV-0606-20-100-35");

            Assert.Equal("ZV", element.MainType);
            Assert.Equal(6, element.Shearbars);
            // This name has no shear bar diameter, so the field keeps 0.
            Assert.Equal(0, element.ShearbarDiameter);
            Assert.Equal(200, element.Height);
        }

        [Fact]
        public void GetElement_GivesNullForANameNoProviderKnows()
        {
            // Only the insulating width differs from the first name, and "XP" alone makes the
            // result null.
            Assert.Null(new StrictNameHitDataElementFactory().GetElement("HIT-XP MVX-0805-20-100-35"));
        }
    }
}
