/*
 * Checks the library's polygon clipping against a rectangle, and its line clipping, which rewrites
 * the endpoints through ref arguments and returns whether any part of the line remains.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using SellaVia.Clipping;
using Xunit;

namespace HIT.Tests.Clipping
{
    public class ClippingTests
    {
        [Fact]
        public void SutherlandHodgman_ClipsASquareToTheRectangle()
        {
            var square = new List<PointF> { new PointF(-1, -1), new PointF(3, -1), new PointF(3, 3), new PointF(-1, 3) };
            // The square reaches from −1 to 3 around the 0..2 rectangle, so every edge is cut and
            // the result should be the rectangle's own corners; the corners are compared exactly.
            var clipped = Polygon.SutherlandHodgman(new RectangleF(0, 0, 2, 2), square);
            Assert.NotEmpty(clipped);
            Assert.All(clipped, p => Assert.InRange(p.X, 0f, 2f));
            Assert.All(clipped, p => Assert.InRange(p.Y, 0f, 2f));
            Assert.Contains(clipped, p => p.X == 0 && p.Y == 0);
            Assert.Contains(clipped, p => p.X == 2 && p.Y == 2);
        }

        [Fact]
        public void CohanSutherland_CutsACrossingLineKeepsAnInnerOneDropsAnOuterOne()
        {
            double x0 = -5, y0 = 5, x1 = 15, y1 = 5;
            Assert.True(Line.CohanSutherland(ref x0, ref y0, ref x1, ref y1, 0, 0, 10, 10));
            // The horizontal line at y = 5 runs from −5 to 15 and is cut to the box edges at 0 and
            // 10, compared to nine decimal places.
            Assert.Equal(0, x0, 9);
            Assert.Equal(10, x1, 9);

            double a0 = 2, b0 = 2, a1 = 8, b1 = 8;
            Assert.True(Line.CohanSutherland(ref a0, ref b0, ref a1, ref b1, 0, 0, 10, 10));
            Assert.Equal(2, a0, 9);
            Assert.Equal(8, b1, 9);

            double c0 = 11, d0 = 0, c1 = 20, d1 = 10;
            // Both ends have x > 10, so the whole line lies right of the box and is rejected.
            Assert.False(Line.CohanSutherland(ref c0, ref d0, ref c1, ref d1, 0, 0, 10, 10));
        }
    }
}
