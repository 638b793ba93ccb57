/*
 * Pulls bearing nodes that overhang the edges of a diagram back inside it along one axis. Each
 * overhanging node is scaled linearly toward an anchor node, which keeps its place. CompressorX
 * and CompressorY run the same algorithm and differ only in which coordinate they read and write.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using SellaVia.Measurement;

namespace HIT.Printing.Fem.Compressors
{
    internal sealed class CommonCompressor
    {
        public static CommonCompressor CompressorX { get; } = new CommonCompressor(p => p.X, (p, v) => new PointF((float)v, p.Position.Y));
        public static CommonCompressor CompressorY { get; } = new CommonCompressor(p => p.Y, (p, v) => new PointF(p.Position.X, (float)v));

        private readonly Func<PointF, float> m_sideSelector;
        private readonly Func<IFeBearingNode, double, PointF> m_pointCreator;

        public CommonCompressor(Func<PointF, float> sideSelector, Func<IFeBearingNode, double, PointF> pointCreator)
        {
            m_sideSelector = sideSelector;
            m_pointCreator = pointCreator;
        }

        /// <summary>
        /// Only the first bearing whose first node lies before 0, and the first bearing whose last
        /// node lies past width, are rescaled. Other bearings are left as they are.
        /// </summary>
        public void CompressFeBearingNode(IEnumerable<IFeBearing> bearings, SellaVia.Measurement.Linear bearingOffset, SellaVia.Measurement.Linear diagramWidth)
        {
            double offset = bearingOffset.get_Value(SellaVia.Measurement.Linear.m);
            double width = diagramWidth.get_Value(SellaVia.Measurement.Linear.m);

            var left = bearings.FirstOrDefault(b => Side(b.Nodes.First()) + offset < 0);
            if (left != null)
            {
                // The anchor is the first node more than 0.2 m inside the left edge. Only nodes
                // before it are moved.
                var fixNode = left.Nodes.FirstOrDefault(n => Side(n) + offset > 0.200);

                var total = Side(fixNode) - Side(left.Nodes.First());
                // The ratio maps the first node exactly onto -offset, the diagram edge. Example:
                // offset 0, first node at -0.3 and anchor at 0.25 give total 0.55 and ratio
                // 0.4545, so the first node moves to 0 and a node at 0 moves to 0.136.
                var ratio = (Side(fixNode) + offset) / total;
                foreach (var node in left.Nodes.Where(n => Side(n) < Side(fixNode)))
                {
                    float delta = Math.Abs(Side(node) - Side(fixNode));
                    double value = Side(fixNode) - (delta * ratio);
                    node.Position = m_pointCreator(node, value);
                }
            }

            var right = bearings.FirstOrDefault(b => Side(b.Nodes.Last()) + offset > width);
            if (right != null)
            {
                var fixNode = right.Nodes.LastOrDefault(n => Side(n) + offset < width - 0.200);

                var total = Side(right.Nodes.Last()) - Side(fixNode);
                // This is the mirror of the left case: the last node lands on width - offset, and
                // nodes between the anchor and the end scale in proportion.
                var ratio = (width - Side(fixNode) - offset) / total;
                foreach (var node in right.Nodes.Where(n => Side(n) > Side(fixNode)))
                {
                    float delta = Math.Abs(Side(node) - Side(fixNode));
                    double value = Side(fixNode) + (delta * ratio);
                    node.Position = m_pointCreator(node, value);
                }
            }
        }

        private float Side(PointF point) => m_sideSelector(point);
        private float Side(IFeBearingNode node) => Side(node.Position);
    }
}
