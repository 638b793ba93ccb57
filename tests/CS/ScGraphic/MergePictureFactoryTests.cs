using System.ComponentModel.Design;
using System.Drawing;
using System.Linq;
using HIT.Contract.Sc;
using HIT.Graphic.Sc;
using SellaVia.Clipping.Gpc;
using SellaVia.Clipping.Gpc.Wrapper;
using SellaVia.ViewGraphic;
using Xunit;

namespace HIT.Tests.ScGraphic
{
    public class MergePictureFactoryTests
    {
        // A box 300 wide, 200 high, 150 deep with the plate behind it, a tension bar (disc and two
        // nuts) and a shear bar that both leave the box.
        private static ScGraphicElement Element()
        {
            var element = new ScGraphicElement();
            element.Items.Add(new ProtectiveBox { Width = 300, Height = 200, Depth = 150 });
            element.Items.Add(new TaperedHolePlate
            {
                Width = 250, Height = 180, Depth = 20, StartPosition = new Position(25, 150, 10),
                TaperedHoleX1 = 60, TaperedHoleY1 = 90, TaperedHoleX2 = 190, TaperedHoleY2 = 90,
                TaperedHoleLength = 30, TaperedHoleDiameter = 20, TaperedHoleAngle = 30, Chamfer = 5, RadiusOfRounding = 10,
            });
            var tension = new TensionBar
            {
                BarType = EBarType.Tension, StartPosition = new Position(150, 0, 100),
                Disc1 = new Disc { Size = 16, InnerDiameter = 17, OuterDiameter = 40, Thickness = 8, StartPosition = new Position(150, 170, 100) },
                Nut1 = new Nut { Size = 16, CornerWidth = 27, WrenchSize = 24, Height = 13, StartPosition = new Position(150, 178, 100) },
                Nut2 = new Nut { Size = 16, CornerWidth = 27, WrenchSize = 24, Height = 13, StartPosition = new Position(150, 120, 100) },
            };
            tension.BarParts.Add(new StraightPart { Diameter = 16, Length = 600 });
            element.Items.Add(tension);
            var shear = new ShearBar { BarType = EBarType.Shear, StartPosition = new Position(50, 0, 0) };
            shear.BarParts.Add(new StraightPart { Diameter = 10, Length = 400 });
            element.Items.Add(shear);
            return element;
        }

        [Fact]
        public void GetPicture_StacksPlanCutAndFrontWithTheGapAndDrawsThem()
        {
            var viewport = new vp_Viewport();
            var factory = new MergePictureFactory(new ServiceContainer());
            var merged = factory.GetPicture(Element(), viewport);
            var top = new vp_Picture(viewport);
            top.Add(merged);
            using (var bitmap = top.ToBitmap(400, 900))
            {
                var views = merged.Collection.Cast<vp_PartPicture>().ToArray();
                Assert.Equal(3, views.Length);
                RectangleF plan = views[0].Bounds, cut = views[1].Bounds, front = views[2].Bounds;
                // Y is the lowest ordinate, Y + Height the highest: each view hangs one gap below the one before.
                Assert.Equal(plan.Y - 50, cut.Y + cut.Height, 3);
                Assert.Equal(cut.Y - 50, front.Y + front.Height, 3);
                Assert.Equal(plan.Height + cut.Height + front.Height + 100, merged.Bounds.Height, 3);
                // The plan reaches to the tension bar's end at 600; the cut is as high as the box.
                Assert.Equal(600, plan.Y + plan.Height, 3);
                Assert.Equal(200, cut.Height, 3);

                // The same view as the bitmap's, to find the pixels of world points.
                viewport.Size(0, 0, 400, 900, false);
                top.Reset();
                viewport.SetScale();
                Color At(double x, double y)
                {
                    var p = new vp_Point(x, y);
                    viewport.TransformPoint(p);
                    return bitmap.GetPixel((int)p.XDraw, (int)p.YDraw);
                }
                bool Ink(Color c) => c.ToArgb() != Color.White.ToArgb();
                Assert.True(Ink(At(280, 20)));                    // box in the plan
                Assert.True(Ink(At(150, 500)));                   // tension bar beyond the box in the plan
                Assert.False(Ink(At(280, -25)));                  // the gap under the plan
                Assert.True(Ink(At(10, cut.Y + 190)));            // box in the cut
                Assert.False(Ink(At(280, cut.Y - 25)));           // the gap under the cut
                Assert.True(Ink(At(290, front.Y + 5)));           // box in the front view
                Assert.True(Ink(At(150, front.Y + 100)));         // disc and nut in the front view
            }
        }

        [Fact]
        public void GpcDifference_CutsTheCornerOffASquare()
        {
            var square = new[] { new PointF(0, 0), new PointF(10, 0), new PointF(10, 10), new PointF(0, 10) };
            var corner = new[] { new PointF(6, 6), new PointF(12, 6), new PointF(12, 12), new PointF(6, 12) };
            var result = new ClippingProvider().Clip(square, corner, GpcOperation.Difference);
            var polygon = Assert.Single(result);
            Assert.Equal(6, polygon.Length);
            Assert.Equal(84, System.Math.Abs(SellaVia.Math.Geo.GetPolygonArea(polygon)), 3);
            Assert.DoesNotContain(polygon, p => p.X > 6 && p.Y > 6);
        }
    }
}
