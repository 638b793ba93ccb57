/*
 * Builds a WPF 3D mesh by extruding a flat outline. SetContour turns Width, Depth and the optional
 * notch size into a four- or six-corner polygon and stores it in _netGen. Triangulate then reads
 * that object's points, triangle indices, contour and openings, and emits top and bottom caps at
 * plus and minus Height/2 and a wall for every outline edge. Plan coordinates are divided by 1000
 * on their way into 3D: plan X stays X and plan Y becomes Z. BottomSide and DrawingStartPoint
 * report the state left by the last SetContour and Triangulate calls.
 */
namespace HIT.Graphics3D
{
    using System.Collections.Generic;
    using System.Windows;
    using System.Windows.Media;
    using System.Windows.Media.Media3D;
    using System.Data;

    using HIT.Contract;
    using SellaVia.Math;

    class BalconyMesh : MeshBase
    {
        /// <summary>
        /// Multiplies every contour coordinate in SetContour. At 1.0 it leaves values unchanged,
        /// but the separate division by 1000 in the 3D code still applies.
        /// </summary>
        protected const double SCALE = 1.0;
        /// <summary>
        /// Each size property defaults to 1.0 and reports every change to
        /// MeshGeneratorBase.PropertyChanged. Depth and Width shape the outline, and Height sets
        /// the extrusion thickness.
        /// </summary>
        public static readonly DependencyProperty DepthProperty = DependencyProperty.Register(
            "Depth",
            typeof(double),
            typeof(BalconyMesh),
            new PropertyMetadata(
                (double)1.0,
                MeshGeneratorBase.PropertyChanged));

        public static readonly DependencyProperty WidthProperty = DependencyProperty.Register(
            "Width",
            typeof(double),
            typeof(BalconyMesh),
            new PropertyMetadata(
                (double)1.0,
                MeshGeneratorBase.PropertyChanged));

        public static readonly DependencyProperty HeightProperty = DependencyProperty.Register(
            "Height",
            typeof(double),
            typeof(BalconyMesh),
            new PropertyMetadata(
                (double)1.0,
                MeshGeneratorBase.PropertyChanged));

        /// <summary>
        /// OpeningDepth and OpeningWidth size the corner notch. When both are zero, SetContour
        /// draws a plain rectangle instead.
        /// </summary>
        public static readonly DependencyProperty OpeningDepthProperty = DependencyProperty.Register(
            "OpeningDepth",
            typeof(double),
            typeof(BalconyMesh),
            new PropertyMetadata(
                (double)1.0,
                MeshGeneratorBase.PropertyChanged));

        public static readonly DependencyProperty OpeningWidthProperty = DependencyProperty.Register(
            "OpeningWidth",
            typeof(double),
            typeof(BalconyMesh),
            new PropertyMetadata(
                (double)1.0,
                MeshGeneratorBase.PropertyChanged));

        public BalconyMesh()
        {
        }

        public double Depth
        {
            get
            {
                return (double)this.GetValue(DepthProperty);
            }

            set
            {
                this.SetValue(DepthProperty, value);
            }
        }

        public double Width
        {
            get
            {
                return (double)this.GetValue(WidthProperty);
            }

            set
            {
                this.SetValue(WidthProperty, value);
            }
        }

        public double Height
        {
            get
            {
                return (double)this.GetValue(HeightProperty);
            }

            set
            {
                this.SetValue(HeightProperty, value);
            }
        }

        public double OpeningDepth
        {
            get
            {
                return (double)this.GetValue(OpeningDepthProperty);
            }

            set
            {
                this.SetValue(OpeningDepthProperty, value);
            }
        }

        public double OpeningWidth
        {
            get
            {
                return (double)this.GetValue(OpeningWidthProperty);
            }

            set
            {
                this.SetValue(OpeningWidthProperty, value);
            }
        }

        /// <summary>
        /// Refilled by each Triangulate call with one bottom-level point per contour vertex, in
        /// contour order. Callers receive this live list rather than a copy.
        /// </summary>
        protected List<Point3D> _bottomSide = new List<Point3D>();
        public List<Point3D> BottomSide
        {
            get
            {
                return _bottomSide;
            }
        }

        public Point3D DrawingStartPoint
        {
            get
            {
                // With an empty contour, the origin is returned instead of reading index 0.
                if (this._netGen.Contour.Count > 0)
                {
                    // Uses the same divide-by-1000 mapping and the -Height/2 level as Triangulate,
                    // so it matches the first BottomSide entry after a triangulation.
                    return new Point3D(this._netGen.Contour[0].X / 1000, -Height / 2, this._netGen.Contour[0].Y / 1000);
                }
                else
                {
                    return new Point3D();
                }
            }

        }
        /// <summary>
        /// The e argument is not read. The outline depends only on the current property values and
        /// the element depth from Graphic3DManager.
        /// </summary>
        protected override void SetContour(DependencyPropertyChangedEventArgs e)
        {
            List<PointD> pts = new List<PointD>(); ;
            var sb = Graphic3DManager.GetHITElementDepth();
            // This is an exact zero test. If only one of the two values is zero, the six-corner
            // branch still runs and two consecutive corners coincide.
            if (this.OpeningWidth == 0 && this.OpeningDepth == 0)
            {
                // Draws a rectangle shifted forward by half the element depth. For example, Width
                // 4, Depth 2 and sb 0.2 give corners (-2,0.1), (2,0.1), (2,2.1) and (-2,2.1).
                pts.Add(new PointD(-this.Width / 2 * SCALE, (0.0 + sb / 2) * SCALE));
                pts.Add(new PointD(this.Width / 2 * SCALE, (0.0 +sb/2) * SCALE));
                pts.Add(new PointD(this.Width / 2 * SCALE, (this.Depth + sb/2) * SCALE));
                pts.Add(new PointD(-this.Width / 2 * SCALE, (this.Depth + sb / 2) * SCALE));
            }
            else
            {
                // Draws a rectangle centred on the origin, with the corner at (-Width/2,-Depth/2)
                // cut away by OpeningWidth × OpeningDepth. For example, Width 4, Depth 2,
                // OpeningWidth 1 and OpeningDepth 0.5 give (-2,-0.5), (-1,-0.5), (-1,-1), (2,-1),
                // (2,1) and (-2,1). The value sb is ignored here.
                pts.Add(new PointD(-this.Width / 2 * SCALE, (-this.Depth / 2 + this.OpeningDepth) * SCALE));
                pts.Add(new PointD((-this.Width / 2 + this.OpeningWidth) * SCALE, (-this.Depth / 2 + this.OpeningDepth) * SCALE));
                pts.Add(new PointD((-this.Width / 2 + this.OpeningWidth) * SCALE, -this.Depth/2 * SCALE));
                pts.Add(new PointD(this.Width / 2 * SCALE, -this.Depth / 2 * SCALE));
                pts.Add(new PointD(this.Width / 2 * SCALE, (this.Depth / 2) * SCALE));
                pts.Add(new PointD(-this.Width / 2 * SCALE, (this.Depth / 2) * SCALE));
            }
            this._netGen.Contour = pts;
        }

        /// <summary>
        /// All output collections and _bottomSide are cleared first, so each call rebuilds the mesh
        /// rather than appending to it.
        /// </summary>
        protected override void Triangulate(DependencyPropertyChangedEventArgs args, Point3DCollection vertices, Vector3DCollection normals, Int32Collection indices, PointCollection textures)
        {
            vertices.Clear();
            normals.Clear();
            indices.Clear();
            textures.Clear();
            _bottomSide.Clear();


            // Indices are read three at a time, so the list length must be a multiple of three, or
            // else reading i+2 runs past the end.
            for (int i = 0; i < this._netGen.TraingleIndices.Count; i = i + 3)
            {
                int p1, p2, p3;
                p1 = this._netGen.TraingleIndices[i];
                p2 = this._netGen.TraingleIndices[i + 1];
                p3 = this._netGen.TraingleIndices[i + 2];

                // Each plan triangle is placed twice, at +Height/2 and at -Height/2. The two
                // copies get opposite flags in CreateTriangle, which makes the caps face opposite
                // ways.
                var point1_1 = new Point3D(this._netGen.Points[p1].X / 1000, Height / 2, (this._netGen.Points[p1].Y / 1000));
                var point1_2 = new Point3D(this._netGen.Points[p2].X / 1000, Height / 2, (this._netGen.Points[p2].Y / 1000));
                var point1_3 = new Point3D(this._netGen.Points[p3].X / 1000, Height / 2, (this._netGen.Points[p3].Y / 1000));

                var point2_1 = new Point3D(this._netGen.Points[p1].X / 1000, -Height / 2, (this._netGen.Points[p1].Y / 1000));
                var point2_2 = new Point3D(this._netGen.Points[p2].X / 1000, -Height / 2, (this._netGen.Points[p2].Y / 1000));
                var point2_3 = new Point3D(this._netGen.Points[p3].X / 1000, -Height / 2, (this._netGen.Points[p3].Y / 1000));

                MeshBase.CreateTriangle(point1_1, point1_2, point1_3, false, vertices, normals, indices, textures);
                MeshBase.CreateTriangle(point2_1, point2_2, point2_3, true, vertices, normals, indices, textures);
            }

            // Builds one wall quad per contour edge. The last vertex wraps to index 0, which
            // closes the outline.
            for (int i = 0; i < this._netGen.Contour.Count; i++)
            {
                int p1, p0;

                p0 = i;
                p1 = i + 1 < this._netGen.Contour.Count ? i + 1 : 0;
                var point1_1 = new Point3D(this._netGen.Contour[p0].X / 1000, Height / 2, (this._netGen.Contour[p0].Y / 1000));
                var point1_2 = new Point3D(this._netGen.Contour[p1].X / 1000, Height / 2, (this._netGen.Contour[p1].Y / 1000));

                var point2_1 = new Point3D(point1_1.X, -Height / 2, point1_1.Z);

                var point2_2 = new Point3D(point1_2.X, -Height / 2, point1_2.Z);

                // The two triangles share the diagonal point1_2–point2_1. They pass opposite flags
                // because their vertex orders run in opposite directions around the quad.
                MeshBase.CreateTriangle(point1_1, point1_2, point2_1, true, vertices, normals, indices, textures);
                MeshBase.CreateTriangle(point1_2, point2_1, point2_2, false, vertices, normals, indices, textures);
                // Only each edge's lower start vertex is stored, giving exactly one point per
                // contour vertex.
                _bottomSide.Add(point2_1);
            }
            // Builds walls for each inner opening outline the same way, also wrapping from the
            // last point to the first.
            for (int i = 0; i < this._netGen.Openings.Count; i++)
            {
                var opening = this._netGen.Openings[i];
                for (int ii = 0; ii < opening.Count; ii++)
                {
                    int p1, p0;

                    p0 = ii;
                    p1 = ii + 1 < opening.Count ? ii + 1 : 0;
                    var point1_1 = new Point3D(opening[p0].X / 1000, Height / 2, (opening[p0].Y / 1000));
                    var point1_2 = new Point3D(opening[p1].X / 1000, Height / 2, (opening[p1].Y / 1000));
                    // Edges whose ends share an X value, meaning edges running along Z, get no
                    // wall.
                    if (point1_1.X == point1_2.X) continue;
                    var point2_1 = new Point3D(point1_1.X, -Height / 2, point1_1.Z);
                    var point2_2 = new Point3D(point1_2.X, -Height / 2, point1_2.Z);

                    MeshBase.CreateTriangle(point1_1, point1_2, point2_1, true, vertices, normals, indices, textures);
                    MeshBase.CreateTriangle(point1_2, point2_1, point2_2, false, vertices, normals, indices, textures);
                }
            }
        }

        /// <summary>
        /// Freezable cloning calls this to obtain a blank BalconyMesh.
        /// </summary>
        protected override Freezable CreateInstanceCore()
        {
            return new BalconyMesh();
        }

    }
}
