/*
 * Base for WPF mesh generators that owns one MeshGeometry3D, exposed through the read-only
 * Geometry property, and rebuilds it when a registered property changes. The static
 * PropertyChanged callback forwards to the virtual instance method, which takes the mesh's four
 * collections off it, lets the derived Triangulate fill them, and then sets them back. The static
 * createTriangle and createRectangle helpers emit flat-shaded faces either into a new mesh or
 * straight into such collections. AddGeometry merges further meshes into Geometry using the same
 * detach-and-restore steps.
 */
using System;
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Media3D;
using System.Windows.Media.Animation;
using System.Diagnostics;
using SellaVia.Measurement;
using SellaVia.NetGen;
using SellaVia.Math;

namespace HIT.Graphics3D
{
    /// <summary>
    /// Lets the Name property serve as this object's runtime name in XAML.
    /// </summary>
    [System.Windows.Markup.RuntimeNameProperty("Name")]
    abstract class MeshGeneratorBase : System.Windows.Media.Animation.Animatable, IMesh
    {
        #region Constructor 

        public MeshGeneratorBase()
        {
            // Gives each instance its own mesh; otherwise every instance would read the single
            // MeshGeometry3D stored as the property's default value and write into shared data.
            Geometry = new MeshGeometry3D();
        }

        #endregion

        #region Dependency Property

        #region Name

        public static readonly DependencyProperty NameProperty =
            DependencyProperty.Register("Name", typeof(string), typeof(MeshGeneratorBase));

        /// <summary>
        /// 索引
        /// </summary>
        public string Name
        {
            [DebuggerStepThrough]
            get { return (string)GetValue(NameProperty); }
            [DebuggerStepThrough]
            set { SetValue(NameProperty, value); }
        }

        #endregion

        #region AutoRefresh

        /// <summary>
        /// Registered with PropertyChanged, so toggling it also triggers a rebuild. The base
        /// PropertyChanged rebuilds whatever its value is; MeshNetGeneratorBase checks it before
        /// starting work.
        /// </summary>
        public static readonly DependencyProperty AutoRefreshProperty =
            DependencyProperty.Register("AutoRefresh", typeof(bool), typeof(MeshGeneratorBase), new PropertyMetadata(true, PropertyChanged));

        public virtual bool AutoRefresh
        {
            [DebuggerStepThrough]
            get { return (bool)GetValue(AutoRefreshProperty); }
            [DebuggerStepThrough]
            set { SetValue(AutoRefreshProperty, value); }
        }

        #endregion

        #region Geometry

        protected static DependencyPropertyKey GeometryKey =
            DependencyProperty.RegisterReadOnly("Geometry", typeof(MeshGeometry3D), typeof(MeshGeneratorBase), new PropertyMetadata(new MeshGeometry3D()));

        public static readonly DependencyProperty GeometryProperty = GeometryKey.DependencyProperty;

        public MeshGeometry3D Geometry
        {
            [DebuggerStepThrough]
            get { return (MeshGeometry3D)GetValue(GeometryProperty); }
            [DebuggerStepThrough]
            protected set { SetValue(GeometryKey, value); }
        }


        #endregion

        #endregion

        #region Property

        #region LinearUnit

        /// <summary>
        /// Every generator works in metres; derived classes convert their input lengths into this
        /// unit before making vertices.
        /// </summary>
        protected MeasurementUnit<Linear> LinearUnit
        {
            get { return Linear.m; }
        }

        #endregion

        #region Scale

        /// <summary>
        /// Constant returned by Scale; it is the same for every instance.
        /// </summary>
        protected const double m_scale = 10;

        public double Scale
        {
            get
            {
                return m_scale;
            }
        }

        #endregion

        #endregion

        #region Method

        #region DependencyProperty WhenChanged

        /// <summary>
        /// Shared change callback for the registered properties; it hands the change to the virtual
        /// instance method so subclasses can override the response. Each property registered with
        /// it belongs to a MeshGeneratorBase type, so the cast yields the owning instance.
        /// </summary>
        protected static void PropertyChanged(DependencyObject obj, DependencyPropertyChangedEventArgs args)
        {
            var value = (obj as MeshGeneratorBase);
            value.PropertyChanged(args);
        }

        #endregion

        #region Triangle

        /// <summary>
        /// 建立三角形
        /// </summary>
        /// <param name="showsFront">是否面向相机</param>
        public static MeshGeometry3D createTriangle(Point3D a, Point3D b, Point3D c, bool showsFront)
        {
            // Returns a standalone single-triangle mesh without texture coordinates. A showsFront
            // of false swaps a and c, which reverses the winding and so flips the normal.
            MeshGeometry3D mesh = new MeshGeometry3D();
            mesh.Positions.Add(showsFront ? a : c);
            mesh.Positions.Add(b);
            mesh.Positions.Add(showsFront ? c : a);

            // The normal is computed from the stored order, so it always agrees with the winding
            // actually used.
            var n = CalculateNormal(mesh.Positions[0], mesh.Positions[1], mesh.Positions[2]);
            mesh.Normals.Add(n);
            mesh.Normals.Add(n);
            mesh.Normals.Add(n);

            mesh.TriangleIndices.Add(0);
            mesh.TriangleIndices.Add(1);
            mesh.TriangleIndices.Add(2);
            return mesh;
        }
        /// <summary>
        /// 建立三角形
        /// </summary>
        /// <param name="showsFront">是否面向相机</param>
        public static void createTriangle(Point3D a, Point3D b, Point3D c, bool showsFront, Point3DCollection vertices, Vector3DCollection normals, Int32Collection indices, PointCollection textures)
        {
            // Index of the first vertex this call appends; the indices below are absolute
            // positions in the shared collection. Example: with 6 vertices already present, the
            // triangle uses indices 6, 7 and 8.
            var index = vertices.Count;

            vertices.Add(showsFront ? a : c);
            vertices.Add(b);
            vertices.Add(showsFront ? c : a);

            var n = CalculateNormal(vertices[index], vertices[index + 1], vertices[index + 2]);
            // The same face normal on all three vertices gives flat shading.
            normals.Add(n);
            normals.Add(n);
            normals.Add(n);

            indices.Add(index);
            indices.Add(index + 1);
            indices.Add(index + 2);

            // One texture coordinate per vertex, so textures stays in step with vertices.
            textures.Add(new System.Windows.Point(0, 1));
            textures.Add(new System.Windows.Point(1, 1));
            textures.Add(new System.Windows.Point(1, 0));
        }
        /// <summary>
        /// 建立矩形
        /// </summary>
        /// <param name="showsFront">是否面向相机</param>
        public static MeshGeometry3D createRectangle(Point3D a, Point3D b, Point3D c, Point3D d, bool showsFront)
        {
            // Builds two triangles, a-b-c and c-d-a (c-b-a and a-d-c when showsFront is false),
            // each with its own three positions and its own normal.
            MeshGeometry3D mesh = new MeshGeometry3D();
            mesh.Positions.Add(showsFront ? a : c);
            mesh.Positions.Add(b);
            mesh.Positions.Add(showsFront ? c : a);

            var n = CalculateNormal(mesh.Positions[0], mesh.Positions[1], mesh.Positions[2]);
            mesh.Normals.Add(n);
            mesh.Normals.Add(n);
            mesh.Normals.Add(n);

            // The second triangle runs c, d, a, a rotation of a-c-d, so both halves wind the same
            // way.
            mesh.Positions.Add(showsFront ? c : a);
            mesh.Positions.Add(d);
            mesh.Positions.Add(showsFront ? a : c);

            n = CalculateNormal(mesh.Positions[3], mesh.Positions[4], mesh.Positions[5]);
            mesh.Normals.Add(n);
            mesh.Normals.Add(n);
            mesh.Normals.Add(n);

            mesh.TriangleIndices.Add(0);
            mesh.TriangleIndices.Add(1);
            mesh.TriangleIndices.Add(2);
            mesh.TriangleIndices.Add(3);
            mesh.TriangleIndices.Add(4);
            mesh.TriangleIndices.Add(5);
            return mesh;
        }
        /// <summary>
        /// 建立矩形
        /// </summary>
        /// <param name="showsFront">是否面向相机</param>
        public static void createRectangle(Point3D a, Point3D b, Point3D c, Point3D d, bool showsFront, Point3DCollection vertices, Vector3DCollection normals, Int32Collection indices, PointCollection textures)
        {
            // Splits along the a-c diagonal as triangles a-b-c and a-c-d, with the same winding
            // rule as createTriangle.
            createTriangle(a, b, c, showsFront, vertices, normals, indices, textures);
            createTriangle(a, c, d, showsFront, vertices, normals, indices, textures);
        }

        /// <summary>
        /// Barycentric test that writes P - A as u*(C - A) + v*(B - A) using dot products, which
        /// also projects P onto the triangle's plane. Strict comparisons count points on an edge or
        /// vertex as outside. Example: A = (0,0,0), B = (0,1,0), C = (1,0,0), P = (0.25,0.25,0)
        /// gives u = v = 0.25 and a sum of 0.5, so the result is true.
        /// </summary>
        protected static bool isPointinTriangle(Point3D P, Point3D A, Point3D B, Point3D C)
        {
            Vector3D v0 = C - A;
            Vector3D v1 = B - A;
            Vector3D v2 = P - A;

            double dot00 = Vector3D.DotProduct(v0, v0);
            double dot01 = Vector3D.DotProduct(v0, v1);
            double dot02 = Vector3D.DotProduct(v0, v2);
            double dot11 = Vector3D.DotProduct(v1, v1);
            double dot12 = Vector3D.DotProduct(v1, v2);

            // Exactly zero when the three corners are collinear; the division then yields infinity
            // or NaN and the final test returns false.
            double inverDeno = 1 / (dot00 * dot11 - dot01 * dot01);

            // u
            double u = (dot11 * dot02 - dot01 * dot12) * inverDeno;

            // v
            double v = (dot00 * dot12 - dot01 * dot02) * inverDeno;

            return u > 0 && v > 0 && u + v < 1;
        }

        /// <summary>
        /// Not normalized: the length is twice the triangle's area, and it is zero for collinear
        /// points. Direction follows the right-hand rule, so swapping two points flips it.
        /// </summary>
        protected static Vector3D CalculateNormal(Point3D p0, Point3D p1, Point3D p2)
        {
            var v0 = new Vector3D(p1.X - p0.X, p1.Y - p0.Y, p1.Z - p0.Z);
            var v1 = new Vector3D(p2.X - p0.X, p2.Y - p0.Y, p2.Z - p0.Z);
            return Vector3D.CrossProduct(v0, v1);
        }

        /// <summary>
        /// Tells whether p1 and p2 lie on the same side of the line through a and b by comparing
        /// the directions of two cross products; a point on the line gives a zero product, which
        /// &gt;= counts as the same side. Example with a = (0,0,0), b = (1,0,0): p1 = (0,1,0) and
        /// p2 = (0,2,0) give a dot of 2, so true; p2 = (0,-1,0) gives -1, so false.
        /// </summary>
        protected static bool sameSide(Point3D p1, Point3D p2, Point3D a, Point3D b)
        {
            var b_a = b - a;
            var p1_a = p1 - a;
            var p2_a = p2 - a;
            var cp1 = Vector3D.CrossProduct(b_a, p1_a);
            var cp2 = Vector3D.CrossProduct(b_a, p2_a);
            return Vector3D.DotProduct(cp1, cp2) >= 0;
        }

        /// <summary>
        /// 将几何体加入该几何体
        /// </summary>
        /// <param name="geometry"></param>
        protected void AddGeometry(MeshGeometry3D geometry, Transform3D transform, Point3DCollection vertices, Vector3DCollection normals, Int32Collection indices, PointCollection textures)
        {
            // Appends after whatever the collections already hold; a null geometry adds nothing.
            if (geometry != null)
            {
                // Taken before any position is added, so every incoming index is shifted by the
                // old vertex count: with 12 existing vertices, an incoming index 2 becomes 14.
                var index = vertices.Count;
                foreach (var pos in geometry.Positions)
                {
                    if (transform != null)
                    {
                        vertices.Add(transform.Transform(pos));
                    }
                    else
                    {
                        vertices.Add(pos);
                    }
                }
                foreach (var norm in geometry.Normals)
                {
                    if (transform != null)
                    {
                        // The Vector3D overload is used for normals, so the translation part of
                        // the transform does not move them.
                        normals.Add(transform.Transform(norm));
                    }
                    else
                    {
                        normals.Add(norm);
                    }
                }
                foreach (var ind in geometry.TriangleIndices)
                {
                    indices.Add(index + ind);
                }
                // Texture coordinates are copied unchanged and only as many as the geometry
                // carries; they are neither offset nor transformed.
                foreach (var p in geometry.TextureCoordinates)
                {
                    textures.Add(p);
                }
            }
        }
        /// <summary>
        /// 將該幾何體加入此幾何體
        /// </summary>
        /// <param name="geometry"></param>
        public void AddGeometry(MeshGeometry3D geometry, Transform3D transform)
        {
            // Unlike the protected overload, a null geometry here throws ArgumentNullException.
            if (geometry != null)
            {
                var mesh = Geometry;
                Point3DCollection vertices = mesh.Positions;
                Vector3DCollection normals = mesh.Normals;
                Int32Collection indices = mesh.TriangleIndices;
                PointCollection textures = mesh.TextureCoordinates;
                // Same detach, fill and restore order as PropertyChanged, with Positions set back
                // last.
                mesh.Positions = null;
                mesh.Normals = null;
                mesh.TriangleIndices = null;
                mesh.TextureCoordinates = null;

                AddGeometry(geometry, transform, vertices, normals, indices, textures);

                mesh.TextureCoordinates = textures;
                mesh.TriangleIndices = indices;
                mesh.Normals = normals;
                mesh.Positions = vertices;
            }
            else
            {
                throw new ArgumentNullException("geometry");
            }
        }
        /// <summary>
        /// 將該幾何體加入此幾何體
        /// </summary>
        /// <param name="geometry"></param>
        public void AddGeometry(MeshGeometry3D[] geometry, Transform3D[] transforms)
        {
            // Needs two non-null, non-empty arrays of equal length, paired by index; otherwise the
            // call does nothing. A null entry in either array is allowed: a null geometry is
            // skipped, and a null transform leaves its positions and normals unchanged.
            if (geometry != null && geometry.Length > 0 && transforms != null && transforms.Length > 0 && geometry.Length == transforms.Length)
            {
                var mesh = Geometry;
                Point3DCollection vertices = mesh.Positions;
                Vector3DCollection normals = mesh.Normals;
                Int32Collection indices = mesh.TriangleIndices;
                PointCollection textures = mesh.TextureCoordinates;
                mesh.Positions = null;
                mesh.Normals = null;
                mesh.TriangleIndices = null;
                mesh.TextureCoordinates = null;

                for (var i = 0; i < geometry.Length; i++)
                {
                    AddGeometry(geometry[i], transforms[i], vertices, normals, indices, textures);
                }

                mesh.TextureCoordinates = textures;
                mesh.TriangleIndices = indices;
                mesh.Normals = normals;
                mesh.Positions = vertices;
            }
        }

        #endregion

        #region PropertyChanged

        /// <summary>
        /// Default rebuild for each registered change. The same collection objects are reused, so
        /// Triangulate has to clear them itself if it wants a fresh mesh.
        /// </summary>
        protected virtual void PropertyChanged(DependencyPropertyChangedEventArgs args)
        {
            var mesh = Geometry;
            Point3DCollection vertices = mesh.Positions;
            Vector3DCollection normals = mesh.Normals;
            Int32Collection indices = mesh.TriangleIndices;
            PointCollection textures = mesh.TextureCoordinates;

            //清楚之前的网格数据
            mesh.Positions = null;
            // While the collections are off the mesh, Triangulate's many additions are not seen by
            // it one at a time; the mesh gets each finished collection when it is set back.
            mesh.Normals = null;
            mesh.TriangleIndices = null;
            mesh.TextureCoordinates = null;

            //开始网格计算
            Triangulate(args, vertices, normals, indices, textures);

            //设置网格体
            mesh.TextureCoordinates = textures;
            mesh.TriangleIndices = indices;
            mesh.Normals = normals;
            // Positions is restored last, so indices, normals and texture coordinates are already
            // in place when the vertex data returns.
            mesh.Positions = vertices;
        }

        /// <summary>
        /// Derived classes fill the four collections here; args describes the triggering change and
        /// can be a default value when a rebuild is started without one.
        /// </summary>
        protected abstract void Triangulate(DependencyPropertyChangedEventArgs args, Point3DCollection vertices, Vector3DCollection normals, Int32Collection indices, PointCollection textures);

        #endregion

        #endregion
    }
}
