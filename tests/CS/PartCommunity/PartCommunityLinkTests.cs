/*
 * Checks the link factory that turns a catalogue element into a CAD model link. IsValid decides
 * whether a type has a model, and GetUrl appends a per-type path and a varset query to the fixed
 * models address.
 */
using HIT.Contract;
using HIT.Data.Elements.Factories;
using HIT.PartCommunity;
using Xunit;

namespace HIT.Tests.PartCommunity
{
    // The wizard's PartCommunity button looks the row's element up by name in the catalogue
    // (IHitDataBase.DataElementFactory) and opens the link the factory builds. The view models
    // themselves cannot be made under Mono: DialogModel calls CollectionChangedEventManager.AddHandler,
    // which Mono's WindowsBase lacks.
    public class PartCommunityLinkTests
    {
        private const string Models = "https://dalnono.partcommunity.com/3d-cad-models/";

        /// <summary>
        /// Builds the element from its type name alone through the strict-name factory; the cast
        /// throws if that factory gives back another kind of element.
        /// </summary>
        private static IHit2DataElement Element(string name)
        {
            return (IHit2DataElement)new StrictNameHitDataElementFactory().GetElement(name);
        }

        /// <summary>
        /// Each varset follows the name. In MV-0808-20-100-35 the 20 becomes H=200, the 100 becomes
        /// B=1000, 08 and 08 become NN and XX, and 35 becomes CC. The shear types add QS from the
        /// last field, and the DD row expects XX=0 although its name reads 0606.
        /// </summary>
        [Theory]
        [InlineData("HIT-HP MV-0808-20-100-35", "hit-hp-mv-dalnono-isoelement-hit-hp-mv-dalnono?info=dalnono/bewehrungssysteme/iso_elemente/high_performance/hit_mv_hp_asmtab.prj&varset={B=1000},{H=200},{NN=8},{XX=8},{CC=35}")]
        [InlineData("HIT-SP MVX-0805-20-100-35", "hit-sp-mvx-dalnono-isoelement-hit-sp-mvx-dalnono?info=dalnono/bewehrungssysteme/iso_elemente/superior_performance/hit_mvx_sp_asmtab.prj&varset={B=1000},{H=200},{NN=8},{XX=5},{CC=35}")]
        [InlineData("HIT-HP ZVX-0604-22-100-35-10", "hit-hp-zvx-dalnono-isoelement-hit-hp-zvx-dalnono?info=dalnono/bewehrungssysteme/iso_elemente/high_performance/hit_zvx_hp_asmtab.prj&varset={B=1000},{H=220},{VV=6},{XX=4},{QS=10},{CC=35}")]
        [InlineData("HIT-SP ZDX-0604-22-100-35-12", "hit-sp-zdx-dalnono-isoelement-hit-sp-zdx-dalnono?info=dalnono/bewehrungssysteme/iso_elemente/superior_performance/hit_zdx_sp_asmtab.prj&varset={B=1000},{H=220},{VV=6},{XX=4},{QS=12},{CC=35}")]
        [InlineData("HIT-HP DD-0606-20-100-35-08", "hit-hp-dd-dalnono-isoelement-hit-hp-dd-dalnono?info=dalnono/bewehrungssysteme/iso_elemente/high_performance/hit_dd_hp_asmtab.prj&varset={B=1000},{H=200},{VV=6},{XX=0},{QS=8},{CC=35}")]
        public void GetUrl_LinksTheCadModelOfEachTypeWithOne(string name, string link)
        {
            var factory = new PartCommunityLinkFactory();
            var element = Element(name);

            Assert.True(factory.IsValid(element));
            Assert.Equal(Models + link, factory.GetUrl(element));
        }

        [Fact]
        public void IsValid_RefusesATypeWithoutCadModel()
        {
            var factory = new PartCommunityLinkFactory();

            // ZV has no CAD model while ZVX with the same figures has one, and a null element is
            // refused instead of throwing.
            Assert.False(factory.IsValid(Element("HIT-HP ZV-0604-22-100-35-10")));
            Assert.False(factory.IsValid(null));
        }
    }
}
