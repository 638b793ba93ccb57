/*
 * Turns Width, Depth and Height into a closed rectangular slab. SetContour writes a Width-by-Depth
 * rectangle, multiplied by SCALE, into the inherited mesh generator. Once the generator has filled
 * its triangle list, Triangulate divides each 2D point by SCALE and places the mesh as a top and
 * bottom cap at ±Height/2. It then adds side walls along the contour edges. The 2D Y axis becomes
 * the 3D Z axis, and Height is measured along 3D Y.
 */
using SellaVia.Math;
using SellaVia.NetGen;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Media3D;

namespace HIT.Graphics3D
{
    class HitElementMesh : MeshBase
    {
        /// <summary>
        /// Contour coordinates are multiplied by this before meshing and divided by it when
        /// vertices are built, so the finished solid keeps its unscaled size.
        /// </summary>
        protected const double SCALE = 1.5d;
        // Heights below this (in m) give no faces.
        protected const double ZTHRESHOLD = 1e-6;
        #region Dependency Properties
        /// <summary>Represents the <see cref="HitElementMesh"/> 
        /// dependency property.</summary>        
        public static readonly DependencyProperty DepthProperty = DependencyProperty.Register("Depth",
             typeof(double), typeof(HitElementMesh), new PropertyMetadata(1d, PropertyChanged));

        /// <summary>
        /// Gets or sets the depth of the element.
        /// </summary>
        public double Depth
        {
            // All three size properties default to 1 and register PropertyChanged as their change
            // callback.
            get { return (double)this.GetValue(DepthProperty); }
            set { SetValue(DepthProperty, value); }
        }

        /// <summary>Represents the <see cref="HitElementMesh"/> 
        /// dependency property.</summary>        
        public static readonly DependencyProperty WidthProperty = DependencyProperty.Register("Width",
             typeof(double), typeof(HitElementMesh), new PropertyMetadata(1d, PropertyChanged));

        /// <summary>
        /// Gets or sets the width of the element.
        /// </summary>
        public double Width
        {
            get { return (double)this.GetValue(WidthProperty); }
            set { SetValue(WidthProperty, value); }
        }

        /// <summary>Represents the <see cref="HitElementMesh"/> 
        /// dependency property.</summary>        
        public static readonly DependencyProperty HeightProperty = DependencyProperty.Register("Height",
             typeof(double), typeof(HitElementMesh), new PropertyMetadata(1d, PropertyChanged));

        /// <summary>
        /// Gets or sets the height of the element.
        /// </summary>
        public double Height
        {
            get { return (double)this.GetValue(HeightProperty); }
            set { SetValue(HeightProperty, value); }
        }
        #endregion
        protected override void SetContour(DependencyPropertyChangedEventArgs e)
        {
            var contour = new List<PointD>();
            // Example: Width = 2, Depth = 1 and a GetHITElementDepth value of 0.4 give the corners
            // (0, -0.8), (2, -0.8), (2, 0.2), (0, 0.2) before scaling, and (0, -1.2), (3, -1.2),
            // (3, 0.3), (0, 0.3) after.
            double ht = Graphic3DManager.GetHITElementDepth();

            contour.Add(new PointD(0, (-Depth + ht / 2) * SCALE));
            contour.Add(new PointD(Width * SCALE, (-Depth + ht / 2) * SCALE));
            contour.Add(new PointD(Width * SCALE, ht / 2 * SCALE));
            contour.Add(new PointD(0, ht / 2 * SCALE));
            _netGen.Contour = contour;
        }

        protected override void Triangulate(DependencyPropertyChangedEventArgs args, Point3DCollection vertices, Vector3DCollection normals, Int32Collection indices, PointCollection textures)
        {
            // Cleared first so each run rebuilds the mesh from scratch; when Height is under
            // ZTHRESHOLD, the collections stay empty.
            vertices.Clear();
            normals.Clear();
            indices.Clear();
            textures.Clear();
            if (Height >= ZTHRESHOLD)
            {
                // Indices come in triples. Every generator triangle is emitted twice, the top copy
                // at +Height/2 with showsFront false and the bottom copy at -Height/2 with true,
                // so the two caps are wound oppositely.
                for (int i = 0; i < _netGen.TraingleIndices.Count; i += 3)
                {
                    int index1 = _netGen.TraingleIndices[i];
                    int index2 = _netGen.TraingleIndices[i + 1];
                    int index3 = _netGen.TraingleIndices[i + 2];

                    var p11 = new Point3D(_netGen.Points[index1].X / SCALE, Height / 2, _netGen.Points[index1].Y / SCALE);
                    var p12 = new Point3D(_netGen.Points[index2].X / SCALE, Height / 2, _netGen.Points[index2].Y / SCALE);
                    var p13 = new Point3D(_netGen.Points[index3].X / SCALE, Height / 2, _netGen.Points[index3].Y / SCALE);

                    var p21 = new Point3D(_netGen.Points[index1].X / SCALE, -Height / 2, _netGen.Points[index1].Y / SCALE);
                    var p22 = new Point3D(_netGen.Points[index2].X / SCALE, -Height / 2, _netGen.Points[index2].Y / SCALE);
                    var p23 = new Point3D(_netGen.Points[index3].X / SCALE, -Height / 2, _netGen.Points[index3].Y / SCALE);

                    CreateTriangle(p11, p12, p13, false, vertices, normals, indices, textures);
                    CreateTriangle(p21, p22, p23, true, vertices, normals, indices, textures);
                }
                for (int i = 0; i < _netGen.Contour.Count; i++)
                {
                    int index1 = i;
                    // The last contour point wraps back to index 0 so the wall also covers the
                    // closing edge.
                    int index2 = i + 1 < _netGen.Contour.Count ? i + 1 : 0;

                    var l1 = new Point3D(_netGen.Contour[index1].X / SCALE, Height / 2, _netGen.Contour[index1].Y / SCALE);
                    var l2 = new Point3D(_netGen.Contour[index2].X / SCALE, Height / 2, _netGen.Contour[index2].Y / SCALE);

                    var l3 = new Point3D(l1.X, -Height / 2, l1.Z);
                    // Each edge becomes the quad l1, l2, l4, l3 split on the diagonal l2–l3; the
                    // reversed flag on the second call stores l2, l3, l4 as l4, l3, l2, which
                    // winds the same way as the first triangle.
                    CreateTriangle(l1, l2, l3, true, vertices, normals, indices, textures);

                    var l4 = new Point3D(l2.X, -Height / 2, l2.Z);
                    CreateTriangle(l2, l3, l4, false, vertices, normals, indices, textures);
                }
            }
        }

        protected override Freezable CreateInstanceCore()
        {
            // Freezable calls this whenever it needs a fresh instance of this type, for example
            // when cloning.
            return new HitElementMesh();
        }
    }
}
