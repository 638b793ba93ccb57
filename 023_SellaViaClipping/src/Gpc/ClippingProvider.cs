using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using Clipper2Lib;

namespace SellaVia.Clipping.Gpc.Wrapper
{
    /// <summary>
    /// Clips one polygon by another and gives the contours of the result, one point array each;
    /// the polygon clipper Clipper2 does the clipping (even-odd filling).
    /// </summary>
    public class ClippingProvider
    {
        /// <summary>Difference is the only operation: the subject less the clip polygon.</summary>
        public List<PointF[]> Clip(PointF[] subject, PointF[] clip, GpcOperation operation)
        {
            var result = Clipper.Difference(ToPaths(subject), ToPaths(clip), FillRule.EvenOdd, 4);
            return result.Select(path => path.Select(p => new PointF((float)p.x, (float)p.y)).ToArray()).ToList();
        }

        private static PathsD ToPaths(PointF[] polygon)
            => new PathsD { new PathD(polygon.Select(p => new PointD(p.X, p.Y))) };
    }
}
