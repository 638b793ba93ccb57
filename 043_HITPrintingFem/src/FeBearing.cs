/*
 * Describes a bearing as a sequence of nodes, with its width taken as the straight plane distance
 * from the first node to the last.
 */
using System.Collections.Generic;
using System.Linq;
using System.Windows;

namespace HIT.Printing.Fem
{
    internal sealed class FeBearing : IFeBearing
    {
        public FeBearing()
        {
        }

        /// <summary>
        /// Länge des Lagers
        /// </summary>
        public double Width
        {
            get
            {
                var la = Nodes.FirstOrDefault();
                if (la is null)
                    return 0;
                var p = new Point(la.Position.X, la.Position.Y);
                var le = Nodes.Last();
                // An empty list or a single node gives zero; e.g. nodes at (0,0), (1,1) and (3,4)
                // give 5, because middle nodes are ignored.
                if (la == le)
                    return 0;
                var l = new Point(le.Position.X, le.Position.Y);
                return Point.Subtract(l, p).Length;
            }
        }

        public IEnumerable<IFeBearingNode> Nodes { get; set; }
        public bool IsCase3PointBearing { get; set; }
    }
}
