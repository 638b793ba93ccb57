using HIT.Graphics3D;
using HIT.Project;
using Moq;
using SellaVia.Common;
using SellaVia.Measurement;
using Xunit;

namespace HIT.Tests.Graphics3D
{
    public class VirtualBalconyTests
    {
        /// <summary>
        /// The 3D balcony of a case 5 position, in metres: width B, length L, height h and the
        /// opening B - Lkx by L - Lky. Case 5 slabs read Lkx by default, so B must not be taken
        /// from it by default, nor h from the height geometry (whose default is hHIT).
        /// </summary>
        [Fact]
        public void Case5BalconyIsMeasuredFromTheSlabAndItsOpening()
        {
            var position = new HitPosition { Text = "3D" };
            position.GeneralStatements.DesignCode = "DIN 1045-1 HIT2";
            position.Geometry.GeometryCase = "Case5";
            var slab = position.Geometry.GetComponentObject<Case5SlabGeometrie>();
            ((Case2SlabGeometrie)slab)[Linear.m] = 3.0;
            slab.set_L(Linear.m, 2.5);
            slab[Linear.m] = 1.8;
            slab.set_Lky(Linear.m, 1.5);
            position.Geometry.GetComponentObject<hHitGeometry>().set_h(Linear.mm, 220);
            position.Geometry.GetComponentObject<hHitGeometry>()[Linear.mm] = 250;
            var controller = new Mock<IViewController>();
            controller.SetupGet(c => c.Model).Returns(position);

            var balcony = new VirtualBalcony(controller.Object);

            Assert.Equal(3.0, balcony.X, 6);
            Assert.Equal(2.5, balcony.Z, 6);
            Assert.Equal(0.22, balcony.Y, 6);
            Assert.Equal(1.2, balcony.OpeningX, 6);
            Assert.Equal(1.0, balcony.OpeningZ, 6);
        }
    }
}
