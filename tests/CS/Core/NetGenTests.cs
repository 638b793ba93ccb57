/*
 * Meshes an L-shaped contour with two square openings and waits up to 30 seconds for the Finished
 * event, then checks the triangles. Each triangle must have a positive signed area, and the areas
 * together must equal the contour less the openings. Any triangle edge lying along a ring edge
 * must be no longer than the 150 step distance. OnEdge decides whether a point lies on the ring
 * edge that starts at a given vertex.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using SellaVia.Math;
using SellaVia.NetGen;
using Xunit;

namespace HIT.Tests.Core
{
    public class NetGenTests
    {
        [Fact]
        public void AnLShapedContourWithOpeningsIsCoveredExactlyByFineTriangles()
        {
            var netGen = NetGenFactory.GetNewNetGen();
            // Clockwise and concave on purpose; the openings are given counter-clockwise.
            var rings = new List<List<PointD>>
            {
                new List<PointD> { new PointD(0, 0), new PointD(0, 600), new PointD(500, 600), new PointD(500, 1200), new PointD(1000, 1200), new PointD(1000, 0) },
                new List<PointD> { new PointD(200, 200), new PointD(400, 200), new PointD(400, 400), new PointD(200, 400) },
                new List<PointD> { new PointD(600, 700), new PointD(800, 700), new PointD(800, 900), new PointD(600, 900) },
            };
            netGen.Contour = rings[0];
            netGen.Openings.Add(rings[1]);
            netGen.Openings.Add(rings[2]);
            netGen.StepDistance = 150;
            // Completion is taken from the Finished event, and Points and TraingleIndices are read
            // only after it fires.
            var finished = new ManualResetEvent(false);
            netGen.Finished += (sender, e) => finished.Set();

            netGen.Start();

            Assert.True(finished.WaitOne(TimeSpan.FromSeconds(30)));
            Assert.False(netGen.HasErrors);
            double area = 0;
            var points = netGen.Points;
            var indices = netGen.TraingleIndices;
            // The indices come in threes, one triangle per group.
            for (int i = 0; i < indices.Count; i += 3)
            {
                PointD a = points[indices[i]], b = points[indices[i + 1]], c = points[indices[i + 2]];
                // The cross product of AB and AC is twice the signed area; it is positive when a,
                // b, c turn counter-clockwise with y pointing up.
                double doubleArea = (b.X - a.X) * (c.Y - a.Y) - (b.Y - a.Y) * (c.X - a.X);
                Assert.True(doubleArea > 0, "every triangle runs counter-clockwise");
                area += doubleArea / 2;
                foreach (var edge in new[] { (a, b), (b, c), (c, a) })
                {
                    // Triangle edges that lie on a given edge are no longer than the step distance.
                    if (rings.Exists(ring => ring.Exists(p => OnEdge(ring, p, edge.Item1) && OnEdge(ring, p, edge.Item2))))
                        Assert.True(Math.Sqrt(Math.Pow(edge.Item1.X - edge.Item2.X, 2) + Math.Pow(edge.Item1.Y - edge.Item2.Y, 2)) <= 150.0001);
                }
            }
            // 1000 × 600 + 500 × 600 = 900000, less two 200 × 200 openings gives 820000, matched
            // to six decimal places.
            Assert.Equal(1000 * 600 + 500 * 600 - 2 * 200 * 200, area, 6);
        }

        // True when q lies on the edge of the ring that starts at p.
        private static bool OnEdge(List<PointD> ring, PointD p, PointD q)
        {
            // The vertex after the last one wraps round to ring[0], closing the ring.
            var r = ring[(ring.IndexOf(p) + 1) % ring.Count];
            double cross = (r.X - p.X) * (q.Y - p.Y) - (r.Y - p.Y) * (q.X - p.X);
            // A near-zero cross product puts q on the line through p and r; the range checks keep
            // q between p and r.
            return Math.Abs(cross) < 1e-6 && q.X >= Math.Min(p.X, r.X) && q.X <= Math.Max(p.X, r.X) && q.Y >= Math.Min(p.Y, r.Y) && q.Y <= Math.Max(p.Y, r.Y);
        }
    }
}
