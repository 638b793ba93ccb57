/*
 * Builds a WPF 3D mesh of a flat plate from the dimensions in Values: rounded corners, a sloped
 * strip along one long edge, and two slotted holes. SetContour works out the 2D outlines in model
 * units. contourBottom becomes the contour of the shared _netGen generator, the two hole outlines
 * are appended to its openings, and contourTop stays local. Triangulate then reads _netGen's
 * triangle indices together with these same lists and divides every coordinate by SCALE. From them
 * it emits top and bottom faces, vertical walls, and the sloped strip above contourBottom's
 * straight upper edge. SetContour must have run on the current values before Triangulate can
 * produce geometry.
 */
using SellaVia.Math;
using HIT.Contract;
using HIT.Data.Graphic.Sc;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Media3D;
using HIT.Contract.Sc;

namespace HIT.Graphics3D
{
    /// <summary>
    /// Taper Hole Plate
    /// </summary>
    internal class TaperedHolePlateMesh : MeshBase
    {
        #region Fields

        /// <summary>
        /// scale for 1000
        /// </summary>
        protected const double SCALE = 1000.0;
        /// <summary>
        /// With the 90° arcs built in SetContour this gives steps of 22.5°, and four new points per
        /// arc, because CreateCurve does not repeat the arc's start point.
        /// </summary>
        protected const int nRad_out = 4;                                //四分之一个圆的点数
        /// <summary>
        /// Slot outline rebuilt by SetContour, then rotated, moved and reversed; the same list
        /// instance is handed to _netGen.Openings and is later walled by Triangulate.
        /// </summary>
        private List<PointD> openingLeft = new List<PointD>();           //左侧洞口
        /// <summary>
        /// Built the same way as openingLeft, but placed at TaperedHoleX2/TaperedHoleY2.
        /// </summary>
        private List<PointD> openingRight = new List<PointD>();          //右侧洞口
        /// <summary>
        /// Holds ten points once SetContour has run: index 0, four arc points, index 5, then four
        /// more arc points. Triangulate hard-codes indices 0–4 and 5–9 for its two fans and index 4
        /// for the filler strip, so changing nRad_out or the point order breaks that geometry.
        /// </summary>
        private List<PointD> contourTop = new List<PointD>();            //上轮廓线
        /// <summary>
        /// Twelve-point outline passed to _netGen as the plate contour; its last two points share y
        /// = Height - RadiusOfRounding, which is the straight edge where the sloped strip from
        /// contourTop attaches.
        /// </summary>
        private List<PointD> contourBottom = new List<PointD>();         //下轮廓线

        #endregion Fields

        #region Constructor

        /// <summary>
        /// Sets the step distance on the inherited generator before any contour is assigned.
        /// </summary>
        public TaperedHolePlateMesh()
            : base()
        {
            _netGen.StepDistance = 50;
        }

        #endregion Constructor

        #region Properties

        #region Values

        /// <summary>
        /// Values Property
        /// </summary>
        public static readonly DependencyProperty ValuesProperty = AHITObject.Register<ISCTaperedHolePlate, TaperedHolePlateMesh>("Values", null, PropertyChanged);

        /// <summary>
        /// Gets or sets the values.
        /// </summary>
        public ISCTaperedHolePlate Values
        {
            get { return (ISCTaperedHolePlate)GetValue(ValuesProperty); }
            set { SetValue(ValuesProperty, value); }
        }

        #endregion Values

        #endregion Properties

        #region Methods

        /// <summary>
        /// Rebuilds all four buffers from scratch on each call; vertices are model units divided by
        /// SCALE, and the plate spans z from 0 up to Depth / SCALE.
        /// </summary>
        protected override void Triangulate(DependencyPropertyChangedEventArgs args, Point3DCollection vertices, Vector3DCollection normals, Int32Collection indices, PointCollection textures)
        {
            vertices.Clear();
            normals.Clear();
            indices.Clear();
            textures.Clear();

            // Until SetContour has supplied a contour, the buffers stay cleared and the mesh is
            // empty.
            if (_netGen.Contour.Count == 0) return;

            //z轴坐标上面等于钢板的宽度，底面等于0
            var zT = this.Values.Depth / SCALE;
            var zB = 0;

            // Builds vertical walls: each segment from points[i] to points[i+1] becomes a quad
            // from zB to zT, split into two triangles. With closed set, a segment from the last
            // point back to the first is added; otherwise n points give n - 1 quads.
            Action<List<PointD>, bool, bool> createTriangles = delegate (List<PointD> points, bool closed, bool showsFront)
            {
                var count = closed ? points.Count : points.Count - 1;

                for (int i = 0; i < count; i++)
                {
                    var p1 = i;
                    var p2 = (i + 1) % points.Count;

                    var v1 = new Point3D(points[p1].X / SCALE, points[p1].Y / SCALE, zT);
                    var v2 = new Point3D(points[p2].X / SCALE, points[p2].Y / SCALE, zB);
                    var v3 = new Point3D(points[p1].X / SCALE, points[p1].Y / SCALE, zB);

                    var v5 = new Point3D(points[p1].X / SCALE, points[p1].Y / SCALE, zT);
                    var v4 = new Point3D(points[p2].X / SCALE, points[p2].Y / SCALE, zT);
                    var v6 = new Point3D(points[p2].X / SCALE, points[p2].Y / SCALE, zB);

                    CreateTriangle(v1, v2, v3, showsFront, vertices, normals, indices, textures);
                    CreateTriangle(v5, v4, v6, showsFront, vertices, normals, indices, textures);
                }
            };

            // Top and bottom faces come from the generator's fill: every three indices name one
            // triangle of _netGen.Points, emitted once at zT with showsFront false and once at zB
            // with showsFront true.
            for (int i = 0; i < _netGen.TraingleIndices.Count; i += 3)
            {
                var p1 = _netGen.TraingleIndices[i];
                var p2 = _netGen.TraingleIndices[i + 1];
                var p3 = _netGen.TraingleIndices[i + 2];

                var v1 = new Point3D(_netGen.Points[p1].X / SCALE, _netGen.Points[p1].Y / SCALE, zT);
                var v2 = new Point3D(_netGen.Points[p2].X / SCALE, _netGen.Points[p2].Y / SCALE, zT);
                var v3 = new Point3D(_netGen.Points[p3].X / SCALE, _netGen.Points[p3].Y / SCALE, zT);

                var v4 = new Point3D(_netGen.Points[p1].X / SCALE, _netGen.Points[p1].Y / SCALE, zB);
                var v5 = new Point3D(_netGen.Points[p2].X / SCALE, _netGen.Points[p2].Y / SCALE, zB);
                var v6 = new Point3D(_netGen.Points[p3].X / SCALE, _netGen.Points[p3].Y / SCALE, zB);

                CreateTriangle(v1, v2, v3, false, vertices, normals, indices, textures);
                CreateTriangle(v4, v5, v6, true, vertices, normals, indices, textures);
            }

            // Hole walls are closed loops, so the last point joins the first.
            createTriangles(openingLeft, true, true);
            createTriangles(openingRight, true, true);
            // Moving the last point, (0, Height - RadiusOfRounding), to the front and walling the
            // list as open leaves out exactly one segment. That segment is the straight edge from
            // (Width, Height - RadiusOfRounding) back to its start, where the sloped strip rises
            // instead of a wall.
            var posBottom = new List<PointD>(contourBottom);
            posBottom.Insert(0, posBottom.Last());
            posBottom.RemoveAt(posBottom.Count - 1);
            createTriangles(posBottom, false, true);

            var rRound = this.Values.RadiusOfRounding;
            // bottomLineY is contourTop[0].Y, i.e. Height - RadiusOfRounding. A top-contour point
            // at height y is lowered to zT - (y - bottomLineY) / SCALE, so the surface drops as
            // far as it rises. Example: RadiusOfRounding 20 and Depth 200 give zT 0.2, and a point
            // at y = Height gets z 0.18.
            var bottomLineY = this.contourTop[0].Y;
            //Start
            var startMiddlePoint = new PointD(contourTop[0].X - rRound, contourTop[0].Y);

            // startMiddlePoint is contourTop[0] shifted by -RadiusOfRounding in x, the same centre
            // CreateCurve used for the first arc. The loop fans from it over points 0 to 4,
            // producing a top triangle whose centre stays at zT while its arc points are lowered,
            // plus a flat copy at zB.
            for (int i = 0; i < 4; i++)
            {
                var p1 = i;
                var p2 = (i + 1) % contourTop.Count;

                var v0 = new Point3D(startMiddlePoint.X / SCALE, startMiddlePoint.Y / SCALE, zT);
                var v1 = new Point3D(contourTop[p1].X / SCALE, contourTop[p1].Y / SCALE, zT - (contourTop[p1].Y - bottomLineY) / SCALE);
                var v2 = new Point3D(contourTop[p2].X / SCALE, contourTop[p2].Y / SCALE, zT - (contourTop[p2].Y - bottomLineY) / SCALE);

                var v3 = new Point3D(startMiddlePoint.X / SCALE, startMiddlePoint.Y / SCALE, zB);
                var v4 = new Point3D(contourTop[p1].X / SCALE, contourTop[p1].Y / SCALE, zB);
                var v5 = new Point3D(contourTop[p2].X / SCALE, contourTop[p2].Y / SCALE, zB);

                CreateTriangle(v0, v1, v2, false, vertices, normals, indices, textures);
                CreateTriangle(v3, v4, v5, true, vertices, normals, indices, textures);
            }

            //End
            var endMiddlePoint = new PointD(contourTop.Last().X + rRound, contourTop[0].Y);
            // endMiddlePoint takes x from the last point plus RadiusOfRounding and y from point 0.
            // The loop fans over points 5 to 9; for i = 9 the modulo wraps p2 to 0, so the last
            // triangle joins point 9 to point 0.
            for (int i = 5; i < contourTop.Count; i++)
            {
                var p1 = i;
                var p2 = (i + 1) % contourTop.Count;

                var v0 = new Point3D(endMiddlePoint.X / SCALE, endMiddlePoint.Y / SCALE, zT);
                var v1 = new Point3D(contourTop[p1].X / SCALE, contourTop[p1].Y / SCALE, zT - (contourTop[p1].Y - bottomLineY) / SCALE);
                var v2 = new Point3D(contourTop[p2].X / SCALE, contourTop[p2].Y / SCALE, zT - (contourTop[p2].Y - bottomLineY) / SCALE);

                var v3 = new Point3D(endMiddlePoint.X / SCALE, endMiddlePoint.Y / SCALE, zB);
                var v4 = new Point3D(contourTop[p1].X / SCALE, contourTop[p1].Y / SCALE, zB);
                var v5 = new Point3D(contourTop[p2].X / SCALE, contourTop[p2].Y / SCALE, zB);

                CreateTriangle(v0, v1, v2, false, vertices, normals, indices, textures);
                CreateTriangle(v3, v4, v5, true, vertices, normals, indices, textures);
            }

            // Two triangles per face fill the region between the two fans. The first joins both
            // centres to point 4. The second joins endMiddlePoint to the points at point 4's
            // height above each centre, lowered the same way as contourTop.
            var v17 = new Point3D(endMiddlePoint.X / SCALE, endMiddlePoint.Y / SCALE, zT);
            var v19 = new Point3D(startMiddlePoint.X / SCALE, startMiddlePoint.Y / SCALE, zT);
            var v18 = new Point3D(contourTop[4].X / SCALE, contourTop[4].Y / SCALE, zT - (contourTop[4].Y - bottomLineY) / SCALE);
            var v20 = new Point3D(endMiddlePoint.X / SCALE, endMiddlePoint.Y / SCALE, zB);
            var v22 = new Point3D(startMiddlePoint.X / SCALE, startMiddlePoint.Y / SCALE, zB);
            var v21 = new Point3D(contourTop[4].X / SCALE, contourTop[4].Y / SCALE, zB);
            CreateTriangle(v17, v19, v18, false, vertices, normals, indices, textures);
            CreateTriangle(v20, v22, v21, true, vertices, normals, indices, textures);

            v17 = new Point3D(endMiddlePoint.X / SCALE, endMiddlePoint.Y / SCALE, zT);
            v19 = new Point3D(startMiddlePoint.X / SCALE, contourTop[4].Y / SCALE, zT - (contourTop[4].Y - bottomLineY) / SCALE);
            v18 = new Point3D(endMiddlePoint.X / SCALE, contourTop[4].Y / SCALE, zT - (contourTop[4].Y - bottomLineY) / SCALE);
            v20 = new Point3D(endMiddlePoint.X / SCALE, endMiddlePoint.Y / SCALE, zB);
            v22 = new Point3D(startMiddlePoint.X / SCALE, contourTop[4].Y / SCALE, zB);
            v21 = new Point3D(endMiddlePoint.X / SCALE, contourTop[4].Y / SCALE, zB);
            CreateTriangle(v17, v19, v18, false, vertices, normals, indices, textures);
            CreateTriangle(v20, v22, v21, true, vertices, normals, indices, textures);

            // Outer walls along contourTop as an open chain of nine segments, each running from zB
            // up to the lowered top height; unlike createTriangles, the upper edge follows the
            // slope.
            for (int i = 0; i < contourTop.Count - 1; i++)
            {
                var p1 = i;
                var p2 = (i + 1) % contourTop.Count;

                var v0 = new Point3D(contourTop[p1].X / SCALE, contourTop[p1].Y / SCALE, zT - (contourTop[p1].Y - bottomLineY) / SCALE);
                var v1 = new Point3D(contourTop[p2].X / SCALE, contourTop[p2].Y / SCALE, zB);
                var v2 = new Point3D(contourTop[p1].X / SCALE, contourTop[p1].Y / SCALE, zB);

                var v3 = new Point3D(contourTop[p1].X / SCALE, contourTop[p1].Y / SCALE, zT - (contourTop[p1].Y - bottomLineY) / SCALE);
                var v4 = new Point3D(contourTop[p2].X / SCALE, contourTop[p2].Y / SCALE, zT - (contourTop[p2].Y - bottomLineY) / SCALE);
                var v5 = new Point3D(contourTop[p2].X / SCALE, contourTop[p2].Y / SCALE, zB);

                CreateTriangle(v0, v1, v2, true, vertices, normals, indices, textures);
                CreateTriangle(v3, v4, v5, true, vertices, normals, indices, textures);
            }
        }

        /// <summary>
        /// Freezable factory; returns a new mesh with no Values set.
        /// </summary>
        protected override Freezable CreateInstanceCore()
        {
            return new TaperedHolePlateMesh();
        }

        /// <summary>
        /// Recomputes the three outlines from Values in the units of Values, since Triangulate
        /// divides by SCALE later. It then assigns contourBottom as the generator contour and
        /// appends both hole lists to _netGen.Openings.
        /// </summary>
        protected override void SetContour(DependencyPropertyChangedEventArgs e)
        {
            //加工顶部轮廓线
            var RoundRadius = Values.RadiusOfRounding;
            contourTop.Clear();
            //v1
            contourTop.Add(new PointD(Values.Width, Values.Height - RoundRadius));
            // The first arc is centred RoundRadius left of (Width, Height - RoundRadius); the arc
            // after (RoundRadius, Height) is centred RoundRadius below that point. Each arc adds
            // four points over 90°.
            CreateCurve(contourTop, -RoundRadius, 0, 90, nRad_out);
            //v3
            contourTop.Add(new PointD(RoundRadius, Values.Height));
            CreateCurve(contourTop, 0, -RoundRadius, 90, nRad_out);

            //加工底部轮廓线
            contourBottom.Clear();
            //v5
            contourBottom.Add(new PointD(0, RoundRadius));
            // Bottom corners are arcs centred at (r, r) and (Width - r, r); the two points at y =
            // Height - r then close the outline with a straight top edge.
            CreateCurve(contourBottom, RoundRadius, 0, 90, nRad_out);
            //v7
            contourBottom.Add(new PointD(Values.Width - RoundRadius, 0));
            CreateCurve(contourBottom, 0, RoundRadius, 90, nRad_out);
            contourBottom.Add(new PointD(Values.Width, Values.Height - RoundRadius));
            contourBottom.Add(new PointD(0, Values.Height - RoundRadius));

            //轮廓线
            _netGen.Contour = contourBottom;

            //锥形孔
            int nRad = 8;
            PointD Center = new PointD(0, 0);

            // The slot outline before placement is a semicircle of radius TaperedHoleDiameter / 2
            // around the origin, a point at x = TaperedHoleLength / cos(|angle|), and a second
            // semicircle around that x, each in eight 22.5° steps. Dividing by the cosine makes
            // the rotated centres lie TaperedHoleLength apart in x: for length 100 and angle 60°,
            // the second centre sits at 200 and projects to 100.
            RoundRadius = Values.TaperedHoleDiameter / 2;
            openingLeft.Clear();
            openingLeft.Add(new PointD(0.0, RoundRadius));
            CreateCurve(openingLeft, 0, -RoundRadius, 180, nRad);
            openingLeft.Add(new PointD(Values.TaperedHoleLength / Math.Cos(Math.Abs(Values.TaperedHoleAngle) / 180.0 * Math.PI), -RoundRadius));
            CreateCurve(openingLeft, 0, RoundRadius, 180, nRad);

            // Each point is rotated by TaperedHoleAngle about the origin and then moved to the
            // hole position. The list is reversed afterwards; because Triangulate walls this same
            // instance, it sees the reversed order too.
            openingLeft.ForEach(delegate (PointD P) { Geo.DrivePoint_DEG(P, Center, Values.TaperedHoleAngle); });
            openingLeft.ForEach(delegate (PointD P) { Geo.Move(ref P, Values.TaperedHoleX1, Values.TaperedHoleY1); });
            openingLeft.Reverse();
            _netGen.Openings.Add(openingLeft);

            // Same outline as openingLeft, positioned at TaperedHoleX2/TaperedHoleY2; RoundRadius
            // still holds the hole radius here.
            openingRight.Clear();
            openingRight.Add(new PointD(0.0, RoundRadius));
            CreateCurve(openingRight, 0, -RoundRadius, 180, nRad);
            openingRight.Add(new PointD(Values.TaperedHoleLength / Math.Cos(Math.Abs(Values.TaperedHoleAngle) / 180.0 * Math.PI), -RoundRadius));
            CreateCurve(openingRight, 0, RoundRadius, 180, nRad);
            openingRight.ForEach(delegate (PointD P) { Geo.DrivePoint_DEG(P, Center, Values.TaperedHoleAngle); });
            openingRight.ForEach(delegate (PointD P) { Geo.Move(ref P, Values.TaperedHoleX2, Values.TaperedHoleY2); });
            openingRight.Reverse();
            _netGen.Openings.Add(openingRight);
        }


        /// <summary>
        /// Appends nRad points on an arc starting at the current last point of contour, so the list
        /// must not be empty. The arc turns around the centre at that point plus (x, y) through
        /// alpha degrees in equal steps. The start point is not repeated: with alpha 90 and nRad 4,
        /// points rotated by 22.5°, 45°, 67.5° and 90° are added.
        /// </summary>
        private void CreateCurve(List<PointD> contour, double x, double y, double alpha, int nRad)
        {
            var start = contour.Last();
            PointD Center = new PointD(start.X, start.Y);
            var End = new PointD(start.X, start.Y);

            PointD V;
            double DA = alpha / nRad;
            Center.X += x;
            Center.Y += y;
            for (int i = 1; i <= nRad; i++)
            {
                // Each step rotates a fresh copy of the start point by the total angle DA * i
                // rather than rotating the previous point, so earlier entries stay untouched and
                // rounding does not build up.
                V = new PointD(End.X, End.Y);
                SellaVia.Math.Geo.DrivePoint_DEG(V, Center, DA * i);
                contour.Add(V);
            }
        }

        #endregion Methods
    }
}
