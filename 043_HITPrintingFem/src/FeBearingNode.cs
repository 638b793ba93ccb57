/*
 * Holds one bearing node: its plane position with min-max force ranges. The converter fills either
 * the point pair or the per-meter pair and leaves the other null.
 */
using System.Diagnostics;
using System.Drawing;

using SellaVia.Measurement;

namespace HIT.Printing.Fem
{

    [DebuggerDisplay("{Position}")]
    internal sealed class FeBearingNode : IFeBearingNode
    {
        public FeBearingNode()
        {
        }

        public PointF Position { get; set; }
        public IMinMax<Lineload> ShearForcePerMeter { get; set; }
        public IMinMax<LineMoment> MomentForcePerMeter { get; set; }
        public IMinMax<Pointload> ShearForce { get; set; }
        public IMinMax<PointMoment> MomentForce { get; set; }

    }
}
