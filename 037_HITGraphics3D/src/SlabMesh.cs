/*
 * Builds a WPF mesh for a slab. SetContour assigns a 2D outline to _netGen.Contour: a plain
 * rectangle or one of two stepped shapes, chosen by OpeningType. Triangulate reads the triangles
 * from _netGen.Points and _netGen.TraingleIndices and extrudes them into a solid of thickness
 * Height centred on 3D Y = 0, so each outline point (X, Y) becomes (X, ±Height/2, Y). Each outline
 * edge gets a side wall unless it is flagged as open at the front, rear, left or right; open edges
 * are collected in four lists instead. Edges of hole outlines in _netGen.Openings always get
 * walls.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Media3D;
using HIT.Graphics3D;

namespace HIT.Graphics3D
{
    internal class SlabMesh : MeshBase
    {
        /// <summary>
        /// SetContour multiplies outline coordinates by SCALE and Triangulate divides by it, so at
        /// 1.0 both steps leave the values unchanged.
        /// </summary>
        protected const double SCALE = 1.0;

        /// <summary>
        /// The outline's back edge sits at -Depth - hitDepth/2, shifted forward by OpeningDepth for
        /// SM and SE; the rear opening test in Triangulate looks for that same position.
        /// </summary>
        public double Depth
        {
            get
            {
                return (double)base.GetValue(DepthProperty);
            }
            set
            {
                base.SetValue(DepthProperty, value);
            }
        }

        /// <summary>
        /// The outline spans X from -Width/2 to +Width/2; the left and right opening tests look for
        /// vertical edges at those two values, within 0.001.
        /// </summary>
        public double Width
        {
            get
            {
                return (double)base.GetValue(WidthProperty);
            }
            set
            {
                base.SetValue(WidthProperty, value);
            }
        }

        public double InsulatingWidth
        {
            get
            {
                return (double)base.GetValue(InsulatingWidthProperty);
            }
            set
            {
                base.SetValue(InsulatingWidthProperty, value);
            }
        }

        public double Height
        {
            get
            {
                return (double)base.GetValue(HeightProperty);
            }
            set
            {
                base.SetValue(HeightProperty, value);
            }
        }

        /// <summary>
        /// When true, horizontal outline edges with |Z| ≤ hitDepth/2 + 0.001 get no wall and are
        /// listed in FrontContourOpening; the other three flags work the same way through their own
        /// tests in Triangulate.
        /// </summary>
        public bool FrontOpen
        {
            get
            {
                return (bool)base.GetValue(FrontOpenProperty);
            }
            set
            {
                base.SetValue(FrontOpenProperty, value);
            }
        }

        public bool RearOpen
        {
            get
            {
                return (bool)base.GetValue(RearOpenProperty);
            }
            set
            {
                base.SetValue(RearOpenProperty, value);
            }
        }

        public bool LeftOpen
        {
            get
            {
                return (bool)base.GetValue(LeftOpenProperty);
            }
            set
            {
                base.SetValue(LeftOpenProperty, value);
            }
        }

        public bool RightOpen
        {
            get
            {
                return (bool)base.GetValue(RightOpenProperty);
            }
            set
            {
                base.SetValue(RightOpenProperty, value);
            }
        }

        /// <summary>
        /// 開口深さ
        /// </summary>
        public double OpeningDepth
        {
            get
            {
                return (double)base.GetValue(OpeningDepthProperty);
            }
            set
            {
                base.SetValue(OpeningDepthProperty, value);
            }
        }

        /// <summary>
        /// 腹見切り寸法（幅）
        /// </summary>
        public double OpeningWidth
        {
            get
            {
                return (double)base.GetValue(OpeningWidthProperty);
            }
            set
            {
                base.SetValue(OpeningWidthProperty, value);
            }
        }

        private OpeningType _openingType = OpeningType.NULL;

        /// <summary>
        /// This is a plain field, not a dependency property, so assigning it does not go through
        /// PropertyChanged. The new value is only read the next time SetContour and Triangulate
        /// run.
        /// </summary>
        public OpeningType OpeningType
        {
            get { return _openingType; }
            set { _openingType = value; }
        }

        /// <summary>
        /// Every Triangulate run clears and refills each opening list, and the properties hand out
        /// these same list objects, so a caller holding one sees its contents replaced. Each entry
        /// holds the two top-face endpoints of one open edge.
        /// </summary>
        protected List<Point3D[]> _frontContourOpening = new List<Point3D[]>();
        /// <summary>
        /// 前方に空いている輪郭
        /// </summary>
        public List<Point3D[]> FrontContourOpening
        {
            get { return _frontContourOpening; }
        }  

        protected List<Point3D[]> _rearContourOpening = new List<Point3D[]>();
        /// <summary>
        /// 後方に空いている輪郭
        /// </summary>
        public List<Point3D[]> RearContourOpening
        {
            get { return _rearContourOpening; }
        }

        protected List<Point3D[]> _leftContourOpening = new List<Point3D[]>();
        /// <summary>
        /// 左に空いている輪郭
        /// </summary>
        public List<Point3D[]> LeftContourOpening
        {
            get { return _leftContourOpening; }
        }

        protected List<Point3D[]> _rightContourOpening = new List<Point3D[]>();
        /// <summary>
        /// 右に空いている輪郭
        /// </summary>
        public List<Point3D[]> RightContourOpening
        {
            get { return _rightContourOpening; }
        }

        /// <summary>
        /// In the outline, X runs across the width and Y runs from the back (most negative) to the
        /// front, with vertices counter-clockwise in X–Y. Only the three branches below add points,
        /// so any other OpeningType leaves the contour empty.
        /// </summary>
        protected override void SetContour(DependencyPropertyChangedEventArgs e)
        {
            List<SellaVia.Math.PointD> contour = new List<SellaVia.Math.PointD>();

            // Shifts the outline so its front lies at -hitDepth/2 instead of 0; Triangulate reads
            // the same value again for its opening tests.
            double hitDepth = Graphic3DManager.GetHITElementDepth();

            //平板ｺﾝﾄｸﾘｰﾄ
            if (this.OpeningType == OpeningType.NULL)
            {    
                // Rectangle example with Width 2, Depth 1, hitDepth 0.2: (-1, -1.1), (1, -1.1),
                // (1, -0.1), (-1, -0.1).
                contour.Add(new SellaVia.Math.PointD(-Width / 2.0 * SCALE, (-Depth - hitDepth/2.0) * SCALE));
                contour.Add(new SellaVia.Math.PointD(Width / 2.0 * SCALE, (-Depth - hitDepth/2.0) * SCALE));
                contour.Add(new SellaVia.Math.PointD(Width / 2.0 * SCALE, (0.0 - hitDepth / 2.0) * SCALE));
                contour.Add(new SellaVia.Math.PointD(-Width / 2.0 * SCALE, (0.0 - hitDepth/2.0) * SCALE));
            }

            //スラブ見切り（正面方向）
            if (OpeningType == OpeningType.SM)
            {
                 // The whole outline moves forward by OpeningDepth, except a centred recess of
                 // width OpeningWidth that stays at -hitDepth/2. Example with Width 2, Depth 1,
                 // hitDepth 0.2, OpeningDepth 0.3, OpeningWidth 0.5: (-1, -0.8), (1, -0.8), (1,
                 // 0.2), (0.25, 0.2), (0.25, -0.1), (-0.25, -0.1), (-0.25, 0.2), (-1, 0.2).
                 contour.Add(new SellaVia.Math.PointD(-Width / 2.0 * SCALE, (-Depth - hitDepth / 2.0 + OpeningDepth) * SCALE));
                 contour.Add(new SellaVia.Math.PointD(Width / 2.0 * SCALE, (-Depth - hitDepth/2.0 + OpeningDepth) * SCALE));
                 SellaVia.Math.PointD p1 = new SellaVia.Math.PointD(Width / 2.0 * SCALE, (0.0 - hitDepth / 2.0 + OpeningDepth) * SCALE);
                 contour.Add(p1);
                 // p1.X - (Width - OpeningWidth)/2 equals OpeningWidth/2, the right side of the
                 // recess. p3 steps back by OpeningDepth, and the next two points repeat p3 and p2
                 // shifted left by OpeningWidth.
                 SellaVia.Math.PointD p2 = new SellaVia.Math.PointD((p1.X - (Width - OpeningWidth) / 2.0) * SCALE, p1.Y);
                 contour.Add(p2);
                 SellaVia.Math.PointD p3 = new SellaVia.Math.PointD(p2.X, (p2.Y - OpeningDepth) * SCALE);
                 contour.Add(p3);
                 contour.Add(new SellaVia.Math.PointD(p3.X - OpeningWidth, p3.Y));
                 contour.Add(new SellaVia.Math.PointD(p2.X - OpeningWidth, p2.Y));               
                 contour.Add(new SellaVia.Math.PointD(-Width / 2.0 * SCALE, (0.0 - hitDepth / 2.0 + OpeningDepth) * SCALE));
            }

            //スラブ見切り（側面方向）
            if (OpeningType == OpeningType.SE)
            {
                // Like SM, but the recess is a strip of width OpeningWidth at the right end
                // instead of the centre. With the same numbers: (-1, -0.8), (1, -0.8), (1, -0.1),
                // (0.5, -0.1), (0.5, 0.2), (-1, 0.2).
                contour.Add(new SellaVia.Math.PointD(-Width / 2.0 * SCALE, (-Depth - hitDepth / 2.0 + OpeningDepth) * SCALE));
                contour.Add(new SellaVia.Math.PointD(Width / 2.0 * SCALE, (-Depth - hitDepth/2.0 + OpeningDepth) * SCALE));
                contour.Add(new SellaVia.Math.PointD(Width / 2.0 * SCALE, -hitDepth / 2.0 * SCALE));
                contour.Add(new SellaVia.Math.PointD((Width / 2.0 - OpeningWidth) * SCALE, -hitDepth / 2.0 * SCALE));
                contour.Add(new SellaVia.Math.PointD((Width / 2.0 - OpeningWidth) * SCALE, (-hitDepth/2.0 + OpeningDepth) * SCALE));
                contour.Add(new SellaVia.Math.PointD(-Width / 2.0 * SCALE, (-hitDepth/2.0 + OpeningDepth) * SCALE));
            }

            _netGen.Contour = contour;
        }

        /// <summary>
        /// Rebuilds everything on each call: the four output collections and the four opening lists
        /// are cleared first, so nothing from an earlier run is kept.
        /// </summary>
        protected override void Triangulate(DependencyPropertyChangedEventArgs args, 
            Point3DCollection vertices, Vector3DCollection normals, 
            Int32Collection indices, PointCollection textures)
        {
            vertices.Clear();
            normals.Clear();
            indices.Clear();
            textures.Clear();
            _frontContourOpening.Clear();
            _rearContourOpening.Clear();
            _leftContourOpening.Clear();
            _rightContourOpening.Clear();

            // TraingleIndices is read in triples, so its count must be a multiple of three or the
            // i + 2 read goes out of range. Each triangle is emitted twice, once per face.
            for (int i = 0; i < _netGen.TraingleIndices.Count; i += 3)
            {
                int index0 = _netGen.TraingleIndices[i];
                int index1 = _netGen.TraingleIndices[i + 1];
                int index2 = _netGen.TraingleIndices[i + 2];

                Point3D p0 = new Point3D(_netGen.Points[index0].X / SCALE, this.Height / 2.0, _netGen.Points[index0].Y / SCALE);
                Point3D p1 = new Point3D(_netGen.Points[index1].X / SCALE, this.Height / 2.0, _netGen.Points[index1].Y / SCALE);
                Point3D p2 = new Point3D(_netGen.Points[index2].X / SCALE, this.Height / 2.0, _netGen.Points[index2].Y / SCALE);

                // Bottom copy of the same triangle; it is passed the opposite boolean flag from
                // the top copy.
                Point3D p3 = new Point3D(_netGen.Points[index0].X / SCALE, -this.Height / 2.0, _netGen.Points[index0].Y / SCALE);
                Point3D p4 = new Point3D(_netGen.Points[index1].X / SCALE, -this.Height / 2.0, _netGen.Points[index1].Y / SCALE);
                Point3D p5 = new Point3D(_netGen.Points[index2].X / SCALE, -this.Height / 2.0, _netGen.Points[index2].Y / SCALE);

                //上面
                CreateTriangle(p0, p1, p2, false, vertices, normals, indices, textures);

                //下面
                CreateTriangle(p3, p4, p5, true, vertices, normals, indices, textures);
            }

            //輪郭線（開口を考慮する）
            for (int j = 0; j < _netGen.Contour.Count; j++)
            {
                int index0 = j;
                // The last vertex wraps to the first, so the closing edge is handled like the
                // others.
                int index1 = j + 1 < _netGen.Contour.Count ? j + 1 : 0;

                //輪郭線（上面）
                Point3D t0 = new Point3D(_netGen.Contour[index0].X / SCALE, this.Height / 2.0, _netGen.Contour[index0].Y / SCALE);
                Point3D t1 = new Point3D(_netGen.Contour[index1].X / SCALE, this.Height / 2.0, _netGen.Contour[index1].Y / SCALE);

                //輪郭線（前面を開け口に対応する）
                bool isTop = (t0.Z == t1.Z);

                double hitDepth = Graphic3DManager.GetHITElementDepth();

                // isTop means the edge runs parallel to X. In the SM example (hitDepth 0.2), the
                // recess edge at Z = -0.1 passes |Z| ≤ 0.101 while the edges at Z = 0.2 fail, so
                // only the recess can be left open at the front.
                bool isFrontOpening = (isTop && Math.Abs(t0.Z) <= (hitDepth/2.0 + 0.001) && this.FrontOpen);
                // Finds the back edge. For SM and SE it lies at -Depth - hitDepth/2 +
                // OpeningDepth, so Z + Depth - OpeningDepth equals -hitDepth/2; for other types
                // the shift is dropped. With Depth 1, hitDepth 0.2 and the plain rectangle, Z =
                // -1.1 gives |-1.1 + 1| = 0.1 ≤ 0.101.
                bool isRearOpening = (this.OpeningType == HIT.Graphics3D.OpeningType.SM || this.OpeningType == HIT.Graphics3D.OpeningType.SE) 
                    ? (isTop && Math.Abs(t0.Z + this.Depth - OpeningDepth) <= (hitDepth/2.0 + 0.001) && this.RearOpen)
                    : (isTop && Math.Abs(t0.Z + this.Depth) <= (hitDepth/2.0 + 0.001) && this.RearOpen);
                // Only non-horizontal edges are tested, using the X of their start point. The
                // inner vertical edges of the SM and SE steps never sit at ±Width/2, so they never
                // match.
                bool isLeftOpening = (!isTop && Math.Abs(t0.X + Width / 2.0) <= 0.001 && this.LeftOpen);
                bool isRightOpening = (!isTop && Math.Abs(t0.X - Width / 2.0) <= 0.001 && this.RightOpen);

                // An edge that matches no enabled opening gets a wall: two triangles spanning the
                // top edge t0–t1 and the points straight below it on the bottom face.
                if (isFrontOpening == false &&
                    isRearOpening == false &&
                    isLeftOpening == false &&
                    isRightOpening == false
                    )
                {
                    //輪郭線（下面）
                    Point3D t2 = new Point3D(t0.X, -this.Height / 2.0, t0.Z);

                    //輪郭線の四角形
                    CreateTriangle(t0, t1, t2, true, vertices, normals, indices, textures);

                    Point3D t3 = new Point3D(t1.X, -this.Height / 2.0, t1.Z);
                    CreateTriangle(t1, t2, t3, false, vertices, normals, indices, textures);
                }
                else
                {
                    // An open edge adds no geometry. Its endpoints go into every list whose test
                    // passed, and those lists share this one array.
                    Point3D[] points = new Point3D[]{ t0,t1 };

                    if (isFrontOpening == true)
                    {
                        _frontContourOpening.Add(points);
                    }

                    if (isRearOpening == true)
                    {                        
                        _rearContourOpening.Add(points);
                    }

                    if (isLeftOpening == true)
                    {
                        _leftContourOpening.Add(points);
                    }

                    if (isRightOpening == true)
                    {
                        _rightContourOpening.Add(points);
                    }
                }
            }

            //荷重範囲（開け口）
            for (int i = 0; i < _netGen.Openings.Count; i++)
            {
                // Hole outlines get walls on every edge with no opening tests, using the same
                // wrap-around and two-triangle wall as the outer outline.
                List<SellaVia.Math.PointD> pd = _netGen.Openings[i];
                for (int j = 0; j < pd.Count; j++)
                {
                    int index0 = j;
                    int index1 = j + 1 < pd.Count ? j + 1 : 0;

                    //輪郭線（上面）
                    Point3D t0 = new Point3D(pd[index0].X / SCALE, this.Height / 2.0, pd[index0].Y / SCALE);
                    Point3D t1 = new Point3D(pd[index1].X / SCALE, this.Height / 2.0, pd[index1].Y / SCALE);

                    //輪郭線（下面）
                    Point3D t2 = new Point3D(t0.X, -this.Height / 2.0, t0.Z);

                    //輪郭線の四角形
                    CreateTriangle(t0, t1, t2, true, vertices, normals, indices, textures);

                    Point3D t3 = new Point3D(t1.X, -this.Height / 2.0, t1.Z);
                    CreateTriangle(t1, t2, t3, false, vertices, normals, indices, textures);
                }
            }
        }
        

        /// <summary>
        /// Freezable requires this factory; WPF uses it when it needs a new instance, for example
        /// while cloning.
        /// </summary>
        protected override Freezable CreateInstanceCore()
        {
            return new SlabMesh();
        }

        #region DependencyObject

        /// <summary>
        /// All dependency properties share the PropertyChanged callback. Doubles default to 1.0 and
        /// the open flags to false, so a new slab with OpeningType NULL is a 1 × 1 × 1 block walled
        /// on every side.
        /// </summary>
        public static readonly DependencyProperty DepthProperty =
            DependencyProperty.Register("Depth", typeof(double), typeof(SlabMesh),
                new PropertyMetadata(1.0, PropertyChanged));

        public static readonly DependencyProperty WidthProperty =
            DependencyProperty.Register("Width", typeof(double), typeof(SlabMesh),
                new PropertyMetadata(1.0, PropertyChanged));

        public static readonly DependencyProperty InsulatingWidthProperty =
            DependencyProperty.Register("InsulatingWidth", typeof(double), typeof(SlabMesh),
                new PropertyMetadata(1.0, PropertyChanged));

        public static readonly DependencyProperty HeightProperty =
            DependencyProperty.Register("Height", typeof(double), typeof(SlabMesh),
                new PropertyMetadata(1.0, PropertyChanged));

        public static readonly DependencyProperty FrontOpenProperty =
            DependencyProperty.Register("FrontOpen", typeof(bool), typeof(SlabMesh),
                new PropertyMetadata(false, PropertyChanged));

        public static readonly DependencyProperty RearOpenProperty =
            DependencyProperty.Register("RearOpen", typeof(bool), typeof(SlabMesh),
                new PropertyMetadata(false, PropertyChanged));

        public static readonly DependencyProperty LeftOpenProperty =
            DependencyProperty.Register("LeftOpen", typeof(bool), typeof(SlabMesh),
                new PropertyMetadata(false, PropertyChanged));

        public static readonly DependencyProperty RightOpenProperty =
           DependencyProperty.Register("RightOpen", typeof(bool), typeof(SlabMesh),
               new PropertyMetadata(false, PropertyChanged));

        /// <summary>
        /// 開口深さ
        /// </summary>
        public static readonly DependencyProperty OpeningDepthProperty =
          DependencyProperty.Register("OpeningDepth", typeof(double), typeof(SlabMesh),
              new PropertyMetadata(1.0, PropertyChanged));

        /// <summary>
        /// 腹見切り寸法（幅）
        /// </summary>
        public static readonly DependencyProperty OpeningWidthProperty =
         DependencyProperty.Register("OpeningWidth", typeof(double), typeof(SlabMesh),
             new PropertyMetadata(1.0, PropertyChanged));
        #endregion
    }
}
