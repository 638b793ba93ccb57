/*
 * Generates a WPF mesh for a thin slab whose upper edge follows a wave. Triangulate clears the
 * four collections it is given and fills them in three passes: a grid for the face at z = Depth/2,
 * a mirrored grid for the face at z = -Depth/2, and a strip along the wavy top edge that joins the
 * two faces across the depth. Each pass records the current vertex count as its base index, adds
 * rows of Slices + 1 vertices, then emits two triangles per grid cell. The dependency properties
 * carry the sizes and grid counts.
 */
using System;
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Media3D;
using SellaVia.Math;
using Petzold.Media3D;

namespace HIT.Graphics3D
{
    /// <summary>
    /// Width spans x from -Width/2 to Width/2, Height spans y from the straight bottom edge at
    /// -Height/2 up to the wave base at Height/2, and Depth separates the two faces along z.
    /// </summary>
    internal class SlabBorderMesh : MeshGeneratorBase
    {
        #region Dependency Fields

        /// <summary>
        /// All seven properties register the inherited PropertyChanged callback; the defaults give
        /// a 5 by 0.25 by 1 slab with 50 slices, one stack, one layer and five wave periods.
        /// </summary>
        public static readonly DependencyProperty DepthProperty = DependencyProperty.Register("Depth", typeof(Double), typeof(SlabBorderMesh),
                                                                                         new PropertyMetadata(1d, new PropertyChangedCallback(PropertyChanged)));

        public static readonly DependencyProperty WidthProperty = DependencyProperty.Register("Width", typeof(Double), typeof(SlabBorderMesh),
                                                                                         new PropertyMetadata(5d, new PropertyChangedCallback(PropertyChanged)));

        public static readonly DependencyProperty HeightProperty = DependencyProperty.Register("Height", typeof(Double), typeof(SlabBorderMesh),
                                                                                         new PropertyMetadata(.25, new PropertyChangedCallback(PropertyChanged)));

        /// <summary>
        /// Stacks is the number of cell rows between the top and bottom edges of each face, so
        /// Stacks + 1 vertex rows are made.
        /// </summary>
        public static readonly DependencyProperty StacksProperty = DependencyProperty.Register("Stacks", typeof(int), typeof(SlabBorderMesh),
                                                                                         new PropertyMetadata(1, new PropertyChangedCallback(PropertyChanged)));

        /// <summary>
        /// Slices is the number of columns along x, shared by all three passes.
        /// </summary>
        public static readonly DependencyProperty SlicesProperty = DependencyProperty.Register("Slices", typeof(int), typeof(SlabBorderMesh),
                                                                                         new PropertyMetadata(50, new PropertyChangedCallback(PropertyChanged)));

        /// <summary>
        /// Layers only sets the row count of the top-edge strip across the depth.
        /// </summary>
        public static readonly DependencyProperty LayersProperty = DependencyProperty.Register("Layers", typeof(int), typeof(SlabBorderMesh),
                                                                                         new PropertyMetadata(1, new PropertyChangedCallback(PropertyChanged)));

        /// <summary>
        /// Frequency counts wave periods across Width: the phase rises by 2π·Frequency over the
        /// Slices columns, so 5 with 50 slices gives one period every 10 columns.
        /// </summary>
        public static readonly DependencyProperty FrequencyProperty = DependencyProperty.Register("Frequency", typeof(Double), typeof(SlabBorderMesh),
                                                                                         new PropertyMetadata(5d, new PropertyChangedCallback(PropertyChanged)));

        #endregion


        public SlabBorderMesh()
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

        public int Stacks
        {
            get
            {
                return (int)GetValue(StacksProperty);
            }
            set
            {
                SetValue(StacksProperty, value);
            }
        }

        public int Slices
        {
            get
            {
                return (int)GetValue(SlicesProperty);
            }
            set
            {
                SetValue(SlicesProperty, value);
            }
        }

        public int Layers
        {
            get
            {
                return (int)GetValue(LayersProperty);
            }
            set
            {
                SetValue(LayersProperty, value);
            }
        }

        public Double Frequency
        {
            get
            {
                return (double)GetValue(FrequencyProperty);
            }
            set
            {
                SetValue(FrequencyProperty, value);
            }
        }

        #endregion

        /// <summary>
        /// Stacks, Slices and Layers are used as divisors, so each must be positive for finite
        /// coordinates. With the defaults each face gets 2 × 51 = 102 vertices and 100 triangles,
        /// and the strip the same again.
        /// </summary>
        protected override void Triangulate(DependencyPropertyChangedEventArgs args,
                                            Point3DCollection vertices,
                                            Vector3DCollection normals,
                                            Int32Collection indices,
                                            PointCollection textures)
        {
            // Clearing first makes every call rebuild the whole mesh instead of appending to the
            // previous one.
            vertices.Clear();
            normals.Clear();
            indices.Clear();
            textures.Clear();

            double x = 0, y, z;
            // With t = -π/2 the first face uses sin(θ + π/2) = cos θ, so the wave starts at its
            // full offset A at the left end.
            double t = -Math.PI / 2;
            //周期性扰动
            double o = 0;
            // The crest amplitude is just under the full height, so the top never dips to y =
            // Height/2 - Height*0.99, keeping it above the bottom edge at -Height/2 when
            // Height is positive.
            double A = -Height * 0.99;

            int StartIndex = 0;

            #region 上表面
            // Build top surface ...
            x = Width / 2;
            // The index loops add this base so their triangles refer to this pass's vertices.
            StartIndex = vertices.Count;
            z = Depth / 2;
            for (int iStack = 0; iStack <= Stacks; iStack++)
            {
                // Rows run from y = Height/2 at iStack 0 down to -Height/2 at iStack = Stacks.
                y = Height / 2 - iStack * Height / Stacks;
                for (int iSlice = 0; iSlice <= Slices; iSlice++)
                {
                    x = -Width / 2 + iSlice * Width / Slices;
                    // Example with the defaults: iSlice 0 gives o = π/2 and sin(o) = 1; iSlice 5
                    // gives o = 3π/2 and sin(o) = -1.
                    o = 2 * Math.PI / Slices * iSlice * Frequency - t;
                    // y holds the row's base height; keeping it in temp_y and restoring it after
                    // the vertex stops one vertex's offset from being carried into the next.
                    var temp_y = y;
                    // The wave is applied in full to the top edge (iStack 0) and scaled down row
                    // by row to nothing at the bottom row, so rows keep their order and the
                    // bottom edge stays straight.
                    if (iStack < Stacks)
                    {
                        // With Stacks = 2 and Height 0.25, row 0 gets the full A·sin(o), up to
                        // ±0.2475, and row 1 half of it.
                        y = y + A * Math.Sin(o) * (Stacks - iStack) / Stacks;
                    }
                    Point3D point = new Point3D(x, y, z);

                    vertices.Add(point);
                    // The normal works out to (0, 0, z): along +z with length Depth/2, not
                    // normalized here.
                    normals.Add(point - new Point3D(x, y, 0));
                    // Texture u runs across the slices and v down the stacks, each from 0 to 1.
                    textures.Add(new Point((double)iSlice / Slices, (double)iStack / Stacks));
                    y = temp_y;
                }
            }

            // Each cell (row r, column c) gives triangles (r,c)-(r+1,c)-(r,c+1) and
            // (r,c+1)-(r+1,c)-(r+1,c+1), which run counter-clockwise seen from +z, so this face's
            // front points along +z.
            for (int iLayer = 0; iLayer < Stacks; iLayer++)
            {
                for (int iSlice = 0; iSlice < Slices; iSlice++)
                {
                    indices.Add(StartIndex + (iLayer * (Slices + 1)) + iSlice);
                    indices.Add(StartIndex + ((iLayer + 1) * (Slices + 1)) + iSlice);
                    indices.Add(StartIndex + (iLayer * (Slices + 1)) + iSlice + 1);
                    indices.Add(StartIndex + (iLayer * (Slices + 1)) + iSlice + 1);
                    indices.Add(StartIndex + ((iLayer + 1) * (Slices + 1)) + iSlice);
                    indices.Add(StartIndex + ((iLayer + 1) * (Slices + 1)) + iSlice + 1);
                }
            }
            #endregion

            #region 底面
            // Build bottom surface ...
            StartIndex = vertices.Count;
            // The second face sits at z = -Depth/2.
            z = -Depth / 2;
            for (int iStack = 0; iStack <= Stacks; iStack++)
            {
                y = Height / 2 - iStack * Height / Stacks;
                for (int iSlice = 0; iSlice <= Slices; iSlice++)
                {
                    // Here o = θ - π/2 and the offset is subtracted, which again gives +A·cos θ
                    // for the same slice index.
                    o = 2 * Math.PI / Slices * iSlice * Frequency + t;
                    var temp_y = y;
                    if (iStack < Stacks)
                    {
                        y = y - A * Math.Sin(o) * (Stacks - iStack) / Stacks;
                    }
                    // x runs from +Width/2 down to -Width/2, so slice s here lies at the x of
                    // slice Slices - s on the first face; since cos(2π·Frequency - θ) = cos θ for
                    // a whole-number Frequency, both faces then have the same top edge at each x.
                    x = Width / 2 - iSlice * Width / Slices;
                    Point3D point = new Point3D(x, y, z);

                    vertices.Add(point);
                    // The normal works out to (0, 0, -Depth/2), along -z.
                    normals.Add(point - new Point3D(x, y, 0));
                    textures.Add(new Point((double)iSlice / Slices, (double)iStack / Stacks));
                    y = temp_y;
                }
            }

            // Same index pattern as the first face, but because x decreases along a row the
            // triangles turn the other way in space and the front faces -z.
            for (int iStack = 0; iStack < Stacks; iStack++)
            {
                for (int iSlice = 0; iSlice < Slices; iSlice++)
                {
                    indices.Add(StartIndex + (iStack * (Slices + 1)) + iSlice);
                    indices.Add(StartIndex + ((iStack + 1) * (Slices + 1)) + iSlice);
                    indices.Add(StartIndex + (iStack * (Slices + 1)) + iSlice + 1);
                    indices.Add(StartIndex + (iStack * (Slices + 1)) + iSlice + 1);
                    indices.Add(StartIndex + ((iStack + 1) * (Slices + 1)) + iSlice);
                    indices.Add(StartIndex + ((iStack + 1) * (Slices + 1)) + iSlice + 1);
                }
            }
            #endregion

            #region 生成四周竖直表面

            // Third pass: rows step along z from -Depth/2 to Depth/2 and columns along x, all
            // starting from the wave base.
            StartIndex = vertices.Count;
            y = Height / 2;
            for (int iLayer = 0; iLayer <= Layers; iLayer++)
            {
                z = -Depth / 2 + iLayer * Depth / Layers;
                for (int iSlice = 0; iSlice <= Slices; iSlice++)
                {
                    x = -Width / 2 + iSlice * Width / Slices;
                    // Same phase as the first face, so the strip's heights match that face's top
                    // edge at each x.
                    o = 2 * Math.PI / Slices * iSlice * Frequency - t;
                    var temp_y = y;
                    // The test holds for every vertex here, since y is set to Height/2 before the
                    // loop and restored after each vertex, so every layer takes the full offset.
                    if (y == Height / 2)
                    {
                        y = y + A * Math.Sin(o);
                    }
                    Point3D point = new Point3D(x, y, z);

                    vertices.Add(point);
                    // The normal works out to (0, y + 1, 0), along +y while the vertex lies above
                    // y = -1.
                    normals.Add(point - new Point3D(x, -1, z));
                    textures.Add(new Point((double)iSlice / Slices, (double)iLayer / Layers));
                    y = temp_y;
                }
            }

            // For a cell, triangle (r,c)-(r+1,c)-(r,c+1) has cross product (-Δz·Δy, Δz·Δx, 0),
            // with Δx and Δz positive for positive Width and Depth, so the strip faces +y, tilted
            // with the wave's slope.
            for (int iLayer = 0; iLayer < Layers; iLayer++)
            {
                for (int iSlice = 0; iSlice < Slices; iSlice++)
                {
                    indices.Add(StartIndex + (iLayer * (Slices + 1)) + iSlice);
                    indices.Add(StartIndex + ((iLayer + 1) * (Slices + 1)) + iSlice);
                    indices.Add(StartIndex + (iLayer * (Slices + 1)) + iSlice + 1);
                    indices.Add(StartIndex + (iLayer * (Slices + 1)) + iSlice + 1);
                    indices.Add(StartIndex + ((iLayer + 1) * (Slices + 1)) + iSlice);
                    indices.Add(StartIndex + ((iLayer + 1) * (Slices + 1)) + iSlice + 1);
                }
            }
            #endregion


        }

        /// <summary>
        /// Freezable requires this override to supply the new instance filled when the mesh is
        /// cloned.
        /// </summary>
        protected override Freezable CreateInstanceCore()
        {
            return new SlabBorderMesh();
        }



    }
}
