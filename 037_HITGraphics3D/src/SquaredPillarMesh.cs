/*
 * Builds a solid rectangular block by extruding a flat outline. SetContour puts a Width-by-Depth
 * rectangle into _netGen.Contour; Triangulate then reads _netGen's Points and TraingleIndices to
 * lay one cap at y = Height and another at y = 0, and walks the contour to add two triangles per
 * edge for the side walls. All geometry goes through the inherited CreateTriangle, which receives
 * the target collections.
 */
using System;
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Media3D;
using SellaVia.Math;
using System.Collections.Generic;

namespace HIT.Graphics3D
{
    /// <summary>
    /// With the default 1 × 1 × 1 size the block spans x 0 to 1, y 0 to 1 and z -1 to 0.
    /// </summary>
    internal class SquaredPillarMesh : MeshBase
    {
        #region Dependency Fields

        /// <summary>
        /// The three properties register the inherited PropertyChanged callback.
        /// </summary>
        public static readonly DependencyProperty DepthProperty = DependencyProperty.Register("Depth", typeof(Double), typeof(SquaredPillarMesh),
                                                                                         new PropertyMetadata(1d, new PropertyChangedCallback(PropertyChanged)));

        public static readonly DependencyProperty WidthProperty = DependencyProperty.Register("Width", typeof(Double), typeof(SquaredPillarMesh),
                                                                                         new PropertyMetadata(1d, new PropertyChangedCallback(PropertyChanged)));

        public static readonly DependencyProperty HeightProperty = DependencyProperty.Register("Height", typeof(Double), typeof(SquaredPillarMesh),
                                                                                         new PropertyMetadata(1d, new PropertyChangedCallback(PropertyChanged)));

        #endregion


        public SquaredPillarMesh()
        {
        }

        #region Public Properties

        public Double Depth
        {
            get
            {
                return (double)GetValue(DepthProperty);
            }
            set
            {
                SetValue(DepthProperty, value);
            }
        }

        public Double Width
        {
            get
            {
                return (double)GetValue(WidthProperty);
            }
            set
            {
                SetValue(WidthProperty, value);
            }
        }


        public Double Height
        {
            get
            {
                return (double)GetValue(HeightProperty);
            }
            set
            {
                SetValue(HeightProperty, value);
            }
        }

        /// <summary>
        /// SCALE is 1, so the multiplications in SetContour and the divisions in Triangulate cancel
        /// and contour units equal model units.
        /// </summary>
        protected const double SCALE = 1;
        #endregion



        /// <summary>
        /// Corners go in the order (0,-D), (W,-D), (W,0), (0,0); the wall loop in Triangulate joins
        /// each corner to the next and the last back to the first, so this order sets the walls.
        /// </summary>
        protected override void SetContour(DependencyPropertyChangedEventArgs e)
        {
            List<PointD> contour = new List<PointD>();
            Graphic3DManager.GetHITElementDepth();
            // Outline is a Width by Depth rectangle in the x–z plane, from z = -Depth to 0.
            contour.Add(new PointD( 0,    -Depth*SCALE));
            contour.Add(new PointD( Width*SCALE,-Depth*SCALE));
            contour.Add(new PointD( Width*SCALE,  0));
            contour.Add(new PointD( 0,    0 ));
            // Triangulate reads this same Contour back to build the walls.
            _netGen.Contour = contour;
        }


        /// <summary>
        /// A 2D point (X, Y) becomes the 3D point (X, height, Y): contour Y maps to z.
        /// </summary>
        protected override void Triangulate(DependencyPropertyChangedEventArgs args,
                                            Point3DCollection vertices,
                                            Vector3DCollection normals,
                                            Int32Collection indices,
                                            PointCollection textures)
        {
            // Clearing first makes each call rebuild the mesh rather than add to it.
            vertices.Clear();
            normals.Clear();
            indices.Clear();
            textures.Clear();


            // TraingleIndices is read three entries at a time, one triangle per step, so its count
            // is taken to be a multiple of three.
            for (int i = 0; i < _netGen.TraingleIndices.Count; i=i+3)
            {
                var p1 = _netGen.TraingleIndices[i];
                var p2 = _netGen.TraingleIndices[i+1];
                var p3 = _netGen.TraingleIndices[i+2];
                // Each 2D triangle is copied twice: at y = Height for the top cap and at y = 0 for
                // the bottom cap.
                Point3D point1 = new Point3D(_netGen.Points[p1].X / SCALE, Height, _netGen.Points[p1].Y / SCALE);
                Point3D point2 = new Point3D(_netGen.Points[p2].X / SCALE, Height, _netGen.Points[p2].Y / SCALE);
                Point3D point3 = new Point3D(_netGen.Points[p3].X / SCALE, Height, _netGen.Points[p3].Y / SCALE);

                Point3D point4 = new Point3D(_netGen.Points[p1].X / SCALE, 0, _netGen.Points[p1].Y / SCALE);
                Point3D point5 = new Point3D(_netGen.Points[p2].X / SCALE, 0, _netGen.Points[p2].Y / SCALE);
                Point3D point6 = new Point3D(_netGen.Points[p3].X / SCALE, 0, _netGen.Points[p3].Y / SCALE);

                // Both caps keep the same vertex order but pass opposite flags to CreateTriangle,
                // since the two caps face opposite ways.
                CreateTriangle(point1, point2, point3, false, vertices, normals, indices, textures);
                CreateTriangle(point4, point5, point6, true, vertices, normals, indices, textures);

            }



            // Each contour edge becomes one wall; for the four-corner rectangle that is 4 walls
            // and 8 triangles.
            for (int i = 0; i < _netGen.Contour.Count; i++)
            {
                int j = i;
                // k wraps to 0 on the last corner so the edge from (0,0) back to (0,-D) closes the
                // outline.
                int k = (i+1)<_netGen.Contour.Count ? (i+1):0;

                Point3D point1 = new Point3D(_netGen.Contour[j].X / SCALE, Height, _netGen.Contour[j].Y / SCALE);
                Point3D point2 = new Point3D(_netGen.Contour[k].X / SCALE, Height, _netGen.Contour[k].Y / SCALE);
                // point3 and point4 drop point1 and point2 to y = 0 to form the wall's lower edge.
                Point3D point3 = new Point3D(point1.X, 0,   point1.Z);
                Point3D point4 = new Point3D(point2.X, 0,   point2.Z);

                // The wall is split along the diagonal from point2 to point3; the halves run
                // opposite ways around the quad (top1, top2, bottom1 versus top2, bottom1,
                // bottom2), hence the opposite flags.
                CreateTriangle(point1, point2, point3,  true, vertices, normals, indices, textures);
                CreateTriangle(point2, point3, point4, false, vertices, normals, indices, textures);
            }

        }

        /// <summary>
        /// Freezable requires this override to supply the new instance filled when the mesh is
        /// cloned.
        /// </summary>
        protected override Freezable CreateInstanceCore()
        {
            return new SquaredPillarMesh();
        }



    }
}
