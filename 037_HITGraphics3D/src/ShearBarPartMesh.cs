/*
 * Builds a round tube mesh along a range of segments of a 3D polyline. The polyline constructor
 * stores the point list, the segment range and the bar diameter, then calls Refresh, which passes
 * empty event arguments to PropertyChanged. For each segment, Triangulate asks
 * PointFactory.getCylinderPoints for two rings of partition points, passing the neighbouring
 * points as well. It links the two rings with quads, and closes the tube with a fan only where the
 * range touches the polyline's first or last point.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Media3D;
using FentaVan.Extensions;
using SellaVia.Math;
using SellaVia.Log;
using SellaVia.Services;
using SellaVia.Measurement;
using SellaVia.Data;
using HIT.Contract;
using HIT.Data.Graphic.Sc;
using HIT.Graphics3D.Factories;

namespace HIT.Graphics3D
{
    /// <summary>
    /// 抗剪筋部件(内部纯抗剪筋夹角为90度时的情况)
    /// </summary>
    class ShearBarPartMesh : MeshGeneratorBase
    {
        IShearReinforcementPart part;
        double diameter;
        Point3D startPoint;

        /// <summary>
        /// The list is held by reference, not copied.
        /// </summary>
        List<Point3D> polyLinePoints;
        /// <summary>
        /// Segment p runs from point p to point p + 1; startIndex is the first segment drawn and
        /// endIndex is one past the last, so endIndex must not exceed Count − 1.
        /// </summary>
        int startIndex;
        int endIndex;

        /// <summary>
        /// Number of points on each ring, which is the number of sides of the tube.
        /// </summary>
        int partition = 20;

        /// <summary>
        /// A default constructor.
        /// </summary>
        public ShearBarPartMesh()
            : base()
        {
        }

        /// <summary>
        /// Creates a mesh for a range of polyline segments.
        /// </summary>
        public ShearBarPartMesh(List<Point3D> polyLinePoints, int startIndex, int endIndex, double diameter)
            : this()
        {
            this.polyLinePoints = polyLinePoints;
            this.startIndex = startIndex;
            this.endIndex = endIndex;
            this.diameter = diameter;
            Refresh();
        }

        /// <summary>
        /// Creates a mesh for a shear reinforcement part.
        /// </summary>
        public ShearBarPartMesh(IShearReinforcementPart part, double diameter, Point3D startPoint)
            : this()
        {
            this.part = part;
            this.diameter = diameter;
            this.startPoint = startPoint;
            Refresh();
        }

        /// <summary>
        /// Called last in each constructor, after all fields are set.
        /// </summary>
        private void Refresh()
        {
            PropertyChanged(new DependencyPropertyChangedEventArgs());
        }

        /// <summary>
        /// 绘图算法
        /// </summary>
        protected override void Triangulate(DependencyPropertyChangedEventArgs args,
            Point3DCollection vertices, Vector3DCollection normals, Int32Collection indices, PointCollection textures)
        {
            vertices.Clear();
            normals.Clear();
            indices.Clear();
            textures.Clear();
            // dia is a radius: the diameter is converted with Linear.mm and LinearUnit, then
            // halved.
            double dia = MeasurementBase<Linear, MeasurementUnit<Linear>>.Convert(diameter, Linear.mm, LinearUnit) / 2;

            for (int p = startIndex; p < endIndex; p++)
            {
                // Neighbours come from the whole polyline, not only the drawn range, and are null
                // only beyond its ends.
                Point3D? point1 = p <= 0 ? null : new Point3D?(polyLinePoints[p - 1]);
                Point3D? point4 = p + 2 >= polyLinePoints.Count ? null : new Point3D?(polyLinePoints[p + 2]);
                var points = PointFactory.getCylinderPoints(point1, polyLinePoints[p], polyLinePoints[p + 1], point4, dia, partition);
                // Each quad links ring 0 to ring 1, and the modulo wraps the last side back to
                // point 0; with partition 20, i = 19 joins points 19 and 0.
                for (int i = 0; i < partition; i++)
                {
                    createRectangle(points[0][i], points[1][i], points[1][(i + 1) % partition], points[0][(i + 1) % partition], false, vertices, normals, indices, textures);
                }

                // The start cap is drawn only on the first drawn segment, and only when the range
                // begins at polyline point 0, so a polyline split over several meshes is capped
                // once at each true end.
                if (startIndex == 0 && startIndex == p)
                {
                    for (int i = 0; i < partition; i++)
                    {
                        createTriangle(polyLinePoints[startIndex], points[0][i], points[0][(i + 1) % partition], true, vertices, normals, indices, textures);
                    }
                }
                // The end cap is drawn on the last drawn segment when it ends at the polyline's
                // final point, as a fan from that point to ring 1.
                if (endIndex == polyLinePoints.Count - 1 && endIndex == p + 1)
                {
                    for (int i = 0; i < partition; i++)
                    {
                        createTriangle(polyLinePoints[endIndex], points[1][i], points[1][(i + 1) % partition], true, vertices, normals, indices, textures);
                    }
                }

            }
        }

        /// <summary>
        /// 创建实例化
        /// </summary>
        protected override Freezable CreateInstanceCore()
        {
            // The new instance has no polyline or part set.
            return new ShearBarPartMesh();
        }
    }
}
