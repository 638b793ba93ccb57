/*
 * Builds a box-like solid whose top surface is a random jagged profile along X, extruded through
 * the depth Z, and appends its faces to WPF mesh collections. Triangulate draws one profile with
 * getTopVectors and passes that same list to every side method, so the top, front, rear, left and
 * right faces meet along identical edges. A face is emitted only if its flag is set in
 * ClosedSides. Front and rear are filled by triangulateBase in horizontal bands clipped under the
 * profile, and the local createRectangle turns quads that have collapsed on one side into
 * triangles.
 */
using System;
using System.Windows.Media;
using System.Windows.Media.Media3D;

namespace HIT.Graphics3D
{
    /// изображение ребра размерна Z
    /// стороны изображения выпуклы в направлении X;
    class EdgeTriangulator : BoxTriangulator
    {
        /// <param name="slices">число сторон, слои</param>
        /// <param name="stacks">число сторон, толщина</param>
        /// <param name="layers">число сторон, высота</param>
        public EdgeTriangulator(int slices, int stacks, int layers)
        {
            // Only slices is range-checked; all three counts are capped at 50, while stacks and
            // layers are only capped.
            if (slices < 3)
            {
                throw new ArgumentException("Slices < 3");
            }
            this.Slices = Math.Min(slices, 50);
            this.Layers = Math.Min(layers, 50);
            this.Stacks = Math.Min(stacks, 50);
        }

        public EdgeTriangulator(Point3D center, Vector3D size, int slices, int stacks, int layers)
            : this(slices, stacks, layers)
        {
            this.Center = center;
            this.Size = size;
        }

        public int Slices { get; set; }
        public int Stacks { get; set; }
        public int Layers { get; set; }
        /// <summary>
        /// A new random profile is drawn on every call, so repeated triangulation gives different
        /// shapes; the bottom face uses the corner points G, F, E, H directly rather than the
        /// profile.
        /// </summary>
        public override void Triangulate(Point3DCollection vertices, Vector3DCollection normals, Int32Collection indices, PointCollection textures)
        {

            Vector3DCollection topVectors = this.getTopVectors();
            if (!((this.ClosedSides & EBoxSide.Left) == EBoxSide.None))
            {
                this.triangulateLeft(topVectors, vertices, normals, indices, textures);
            }
            if (!((this.ClosedSides & EBoxSide.Right) == EBoxSide.None))
            {
                this.triangulateRight(topVectors, vertices, normals, indices, textures);
            }
            if (!((this.ClosedSides & EBoxSide.Front) == EBoxSide.None))
            {
                this.triangulateFront(topVectors, vertices, normals, indices, textures);
            }
            if (!((this.ClosedSides & EBoxSide.Rear) == EBoxSide.None))
            {
                this.triangulateRear(topVectors, vertices, normals, indices, textures);
            }
            if (!((this.ClosedSides & EBoxSide.Top) == EBoxSide.None))
            {
                this.triangulateTop(topVectors, vertices, normals, indices, textures);
            }
            if (!((this.ClosedSides & EBoxSide.Bottom) == EBoxSide.None))
            {
                MeshGeneratorBase.createRectangle(this.G, this.F, this.E, this.H, false, vertices, normals, indices, textures);
            }
        }


        /// <summary>
        /// рассчитывает направляющие векторы на выпуклой части
        /// </summary>
        protected Vector3DCollection getTopVectors()
        {
            // Returns Slices + 1 vectors relative to Center. The first and last sit at the bottom
            // corners (±Size.X/2, -Size.Y/2), and the ones between step by Size.X / Slices in X
            // with a random height. Example: Slices = 4 and Size.X = 2 give X = -1, -0.5, 0, 0.5,
            // 1.
            var topVectors = new Vector3DCollection();

            int zahl1 = 0;
            int zahl2 = 100;

            Random random = new Random();

            double xvalue = this.Size.X / this.Slices;


            // Die äußere Schicht der länglichen Platte erstellen
            topVectors.Add(new Vector3D(-this.Size.X / 2, -this.Size.Y / 2, 0));
            for (int i = 1; i <= this.Slices - 1; i++)
            {
                var prev = topVectors[i - 1];
                var v = default(Vector3D);
                v.X = (prev.X + xvalue);
                // Next(0, 100) returns 0 to 99, so each inner height is 0 to 0.99 times Size.Y
                // above Center, not offset by -Size.Y/2 like the end points; with Size.Y = 2 a
                // draw of 40 gives Y = 0.8.
                int zahl3 = random.Next(zahl1, zahl2);
                double zahl = zahl3 / 100.0;
                v.Y = this.Size.Y * zahl;

                topVectors.Add(v);
            }
            topVectors.Add(new Vector3D(this.Size.X / 2, -this.Size.Y / 2, 0));

            return topVectors;
        }

        protected void triangulateTop(Vector3DCollection topVectors,
            Point3DCollection vertices, Vector3DCollection normals, Int32Collection indices, PointCollection textures)
        {
            // Covers the strip between each pair of neighbouring profile points with Stacks quads
            // along Z, from -Size.Z/2 to +Size.Z/2; Math.Min keeps an edge from passing Size.Z
            // when the division rounds. Example: Stacks = 4 and Size.Z = 2 give edges at z offsets
            // -1, -0.5, 0, 0.5, 1.
            double stackHeight = this.Size.Z / this.Stacks;
            for (int i = 1; i < topVectors.Count; i++)
            {
                for (int j = 0; j < this.Stacks; j++)
                {
                    Point3D p1 = this.Center + topVectors[i - 1] + new Vector3D(0, 0, -0.5) * this.Size.Z + new Vector3D(0, 0, 1) * Math.Min(j * stackHeight, this.Size.Z);
                    Point3D p2 = this.Center + topVectors[i - 1] + new Vector3D(0, 0, -0.5) * this.Size.Z + new Vector3D(0, 0, 1) * Math.Min((j + 1) * stackHeight, this.Size.Z);
                    Point3D p3 = this.Center + topVectors[i] + new Vector3D(0, 0, -0.5) * this.Size.Z + new Vector3D(0, 0, 1) * Math.Min((j + 1) * stackHeight, this.Size.Z);
                    Point3D p4 = this.Center + topVectors[i] + new Vector3D(0, 0, -0.5) * this.Size.Z + new Vector3D(0, 0, 1) * Math.Min(j * stackHeight, this.Size.Z);
                    MeshGeneratorBase.createRectangle(p1, p2, p3, p4, true, vertices, normals, indices, textures);
                }
            }
        }

        protected void triangulateFront(Vector3DCollection topVectors,
           Point3DCollection vertices, Vector3DCollection normals, Int32Collection indices, PointCollection textures)
        {
            // Front lies at +Size.Z/2 with showsFront true and rear at -Size.Z/2 with false, so
            // the two faces are wound in opposite directions.
            this.triangulateBase(topVectors, new Vector3D(0, 0, 0.5) * this.Size.Z, true, vertices, normals, indices, textures);
        }
        protected void triangulateRear(Vector3DCollection topVectors,
            Point3DCollection vertices, Vector3DCollection normals, Int32Collection indices, PointCollection textures)
        {
            this.triangulateBase(topVectors, new Vector3D(0, 0, -0.5) * this.Size.Z, false, vertices, normals, indices, textures);
        }

        protected void triangulateLeft(Vector3DCollection topVectors,
            Point3DCollection vertices, Vector3DCollection normals, Int32Collection indices, PointCollection textures)
        {
            // Joins the corners H and E to the first profile point at both Z ends; the face is
            // skipped only when both pairs coincide, since the quad would then have zero area.
            Point3D p1 = this.H;
            Point3D p2 = this.E;
            // These points start from Center.
            Point3D p3 = this.Center + topVectors[0] + new Vector3D(0, 0, 0.5) * this.Size.Z;
            Point3D p4 = this.Center + topVectors[0] + new Vector3D(0, 0, -0.5) * this.Size.Z;

            if (!Point3D.Equals(p1, p4) || !Point3D.Equals(p2, p3))
            {
                MeshGeneratorBase.createRectangle(p1, p2, p3, p4, true, vertices, normals, indices, textures);
            }
        }

        protected void triangulateRight(Vector3DCollection topVectors,
          Point3DCollection vertices, Vector3DCollection normals, Int32Collection indices, PointCollection textures)
        {
            // Same as the left face but at the last profile point with the F and G corners, with
            // the order of the two Z ends swapped.
            Point3D p1 = this.F;
            Point3D p2 = this.G;
            Point3D p3 = this.Center + topVectors[topVectors.Count - 1] + new Vector3D(0, 0, -0.5) * this.Size.Z;
            Point3D p4 = this.Center + topVectors[topVectors.Count - 1] + new Vector3D(0, 0, 0.5) * this.Size.Z;


            if (!Point3D.Equals(p1, p4) || !Point3D.Equals(p2, p3))
            {
                MeshGeneratorBase.createRectangle(p1, p2, p3, p4, true, vertices, normals, indices, textures);
            }
        }
        /// <summary>
        /// Triangulierung der Deck- und Grundfläche
        /// </summary>
        private void triangulateBase(Vector3DCollection topVectors, Vector3D zVector, bool showsFront,
            Point3DCollection vertices, Vector3DCollection normals, Int32Collection indices, PointCollection textures)
        {
            // Declared outside the loops because the check after the band loop reads the last quad
            // built.
            Point3D p1 = default(Point3D);
            Point3D p2 = default(Point3D);
            Point3D p3 = default(Point3D);
            Point3D p4 = default(Point3D);
            Point3D center = this.Center + zVector;
            // Each strip between two profile points is filled bottom-up in bands of Size.Y /
            // Layers, starting at -Size.Y/2 under Center, with every corner clipped to the profile
            // height at its own X.
            double layerHeight = this.Size.Y / this.Layers;
            for (int i = 1; i < topVectors.Count; i++)
            {
                Vector3D prev = topVectors[i - 1];
                Vector3D current = topVectors[i];
                Point3D layer01 = center + new Vector3D(1, 0, 0) * prev.X + new Vector3D(0, -0.5, 0) * this.Size.Y;
                Point3D layer02 = center + new Vector3D(1, 0, 0) * current.X + new Vector3D(0, -0.5, 0) * this.Size.Y;
                for (int j = 0; j < this.Layers; j++)
                {
                    p1 = layer01 + new Vector3D(0, j, 0) * layerHeight;
                    p2 = layer02 + new Vector3D(0, j, 0) * layerHeight;
                    p3 = layer02 + new Vector3D(0, (j + 1), 0) * layerHeight;
                    p4 = layer01 + new Vector3D(0, (j + 1), 0) * layerHeight;
                    // Example: Size.Y = 2 and Layers = 4 give bands 0.5 high from -1; if the
                    // profile at prev is at +0.3, p4.Y goes -0.5, then 0, then 0.5 is clipped to
                    // 0.3. A clipped side may shrink to a point, which createRectangle turns into
                    // a triangle.
                    p1.Y = Math.Min(center.Y + prev.Y, p1.Y);
                    p2.Y = Math.Min(center.Y + current.Y, p2.Y);
                    p3.Y = Math.Min(center.Y + current.Y, p3.Y);
                    p4.Y = Math.Min(center.Y + prev.Y, p4.Y);
                    this.createRectangle(p1, p2, p3, p4, showsFront, vertices, normals, indices, textures);
                    // Exact equality works here because Math.Min returns one of its arguments
                    // unchanged; once both upper corners sit on the profile, the strip is closed
                    // and no more bands are made.
                    if (p3.Y == center.Y + current.Y && p4.Y == center.Y + prev.Y)
                    {
                        break;
                    }
                }
                // Inner profile points can reach 0.99·Size.Y, which is above the top band at
                // +Size.Y/2, so the bands can all end below the profile; one extra quad then joins
                // the last band's top edge to the two profile points.
                if (!(p3.Y == center.Y + current.Y && p4.Y == center.Y + prev.Y))
                {
                    p1 = p4;
                    p2 = p3;
                    p3 = center + current;
                    p4 = center + prev;
                    this.createRectangle(p1, p2, p3, p4, showsFront, vertices, normals, indices, textures);
                }
            }
        }

        protected void createRectangle(Point3D a, Point3D b, Point3D c, Point3D d,
            bool showsFront, Point3DCollection vertices, Vector3DCollection normals, Int32Collection indices, PointCollection textures)
        {
            // If a and d coincide, or b and c, the quad has collapsed and only the three distinct
            // corners are passed on as a triangle; otherwise the full quad goes to
            // MeshGeneratorBase.createRectangle.
            if (Point3D.Equals(a, d))
            {
                MeshGeneratorBase.createTriangle(a, b, c, showsFront, vertices, normals, indices, textures);
            }
            else if (Point3D.Equals(b, c))
            {
                MeshGeneratorBase.createTriangle(a, b, d, showsFront, vertices, normals, indices, textures);
            }
            else
            {
                MeshGeneratorBase.createRectangle(a, b, c, d, showsFront, vertices, normals, indices, textures);
            }
        }
    }
}
