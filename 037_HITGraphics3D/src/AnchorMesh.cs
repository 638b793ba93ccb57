/*
 * Builds a closed solid of revolution about the Z axis from the IAnchor held in Values: a disc cap
 * at z = 0, then five stacked bands running toward negative Z, then a closing cap. Values and
 * DegreeStep are both registered with the base PropertyChanged callback. That callback detaches
 * the mesh's collections and calls Triangulate, so the whole mesh is rebuilt on each change.
 * Lengths from IAnchor are read as millimetres and converted into LinearUnit before any vertex is
 * made. Every face goes through the base createTriangle and createRectangle helpers.
 */
using System;
using System.Linq;
using System.Text;
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Media3D;
using System.Windows.Media.Animation;
using System.Diagnostics;
using SellaVia.Measurement;
using SellaVia.NetGen;
using SellaVia.Math;
using HIT.Contract;

namespace HIT.Graphics3D
{
    /// <summary>
    /// Each band is a ring of quads between two circles sampled at the same angles, so neighbouring
    /// bands meet at identical positions but share no vertices; every triangle carries its own
    /// three vertices and one flat normal.
    /// </summary>
    class AnchorMesh : MeshGeneratorBase 
    {
        #region Constructor

        public AnchorMesh()
        {

        }

        #endregion

        #region Dependency Property

        #region Values

        /// <summary>
        /// A null value yields an empty mesh, because Triangulate clears the collections first and
        /// then skips all generation.
        /// </summary>
        public static readonly DependencyProperty ValuesProperty =
            AHITObject.Register<IAnchor, AnchorMesh>("Values", null, PropertyChanged);

        /// <summary>
        /// 锚栓数据
        /// </summary>
        public IAnchor Values
        {
            [DebuggerStepThrough]
            get { return (IAnchor)GetValue(ValuesProperty); }
            [DebuggerStepThrough]
            set { SetValue(ValuesProperty, value); }
        }

        #endregion

        #region DegreeStep

        /// <summary>
        /// Angular width in degrees of each wedge around the axis; the default 6 gives 60 wedges
        /// per ring. A value that does not divide 360 leaves a narrower last wedge, since every
        /// loop clamps its end angle at 360.
        /// </summary>
        public static readonly DependencyProperty DegreeStepProperty =
    AHITObject.Register<int, AnchorMesh>("DegreeStep", 6, PropertyChanged);

        /// <summary>
        /// 角度步长
        /// </summary>
        public int DegreeStep
        {
            [DebuggerStepThrough]
            get { return (int)GetValue(DegreeStepProperty); }
            [DebuggerStepThrough]
            set { SetValue(DegreeStepProperty, value); }
        }

        #endregion

        #endregion

        #region Method

        /// <summary>
        /// Freezable cloning asks for a fresh instance of the concrete type here before copying
        /// property values onto it.
        /// </summary>
        protected override Freezable CreateInstanceCore()
        {
            return new AnchorMesh();
        }

        /// <summary>
        /// Receives the mesh's own collections while they are detached from Geometry, and must
        /// leave them holding complete, index-consistent data when it returns.
        /// </summary>
        protected override void Triangulate(DependencyPropertyChangedEventArgs args, Point3DCollection vertices, Vector3DCollection normals, Int32Collection indices, PointCollection textures)
        {
            // Clearing first makes a rebuild replace everything, including geometry appended
            // earlier through AddGeometry.
            vertices.Clear();
            normals.Clear();
            indices.Clear();
            textures.Clear();

            var anchor = Values;
            if(anchor != null)
            {
                var startz = 0.0;
                // d1 and d2 are diameters, so halving gives the radii; r1 is used for the middle
                // band and r2 for both ends.
                var r1 = Linear.mm.Convert(anchor.d1 / 2, LinearUnit);
                var r2 = Linear.mm.Convert(anchor.d2 / 2, LinearUnit);
                var t1 = Linear.mm.Convert(anchor.t1, LinearUnit);
                var t2 = Linear.mm.Convert(anchor.t2, LinearUnit);
                // The middle band takes whatever length is left after two end bands (t1) and two
                // tapers (t2), so the solid spans exactly l. Example: l = 100, t1 = 5, t2 = 3 mm
                // gives t3 = 100 - 2*(5+3) = 84 mm, i.e. 0.084 in metres. If l is shorter than
                // 2*(t1+t2), t3 is negative and the middle band runs back toward +Z.
                var t3 = Linear.mm.Convert(anchor.l, LinearUnit) - 2 * (t1 + t2);

                var step = DegreeStep;
                // Degrees-to-radians factor; the loop counters stay in whole degrees and are
                // scaled only where Cos and Sin are called.
                var angle = System.Math.PI / 180;

                #region Poly - PointList
                // Top cap: a fan from the axis to consecutive rim points at radius r2. Centre,
                // angle i, then angle i+step winds counter-clockwise seen from +Z, so the
                // cross-product normal points toward +Z.
                for (int i = 0, istep = step; i < 360; i += istep)
                {
                    double x = r2 * System.Math.Cos(angle * i);
                    double y = r2 * System.Math.Sin(angle * i);
                    // Clamping the end angle to 360 closes the ring exactly; with a step of 7 the
                    // last wedge runs from 357 to 360 degrees instead of to 364.
                    double _x = r2 * System.Math.Cos(angle * System.Math.Min(i + istep, 360));
                    double _y = r2 * System.Math.Sin(angle * System.Math.Min(i + istep, 360));

                    Point3D a = new Point3D(0, 0, startz);
                    Point3D b = new Point3D(x, y, startz);
                    Point3D c = new Point3D(_x, _y, startz);

                    createTriangle(a, b, c, true, vertices, normals, indices, textures);
                }
                #endregion
                #region Poly - Side Unit 1
                // First end band: a straight cylinder of radius r2 dropping t1 from z = 0. Each
                // quad is given as top-left, top-right, bottom-right, bottom-left, and
                // createRectangle splits it on the a-c diagonal.
                for (int i = 0, istep = step; i < 360; i += istep)
                {
                    double x = r2 * System.Math.Cos(angle * i);
                    double y = r2 * System.Math.Sin(angle * i);
                    double _x = r2 * System.Math.Cos(angle * System.Math.Min(i + istep, 360));
                    double _y = r2 * System.Math.Sin(angle * System.Math.Min(i + istep, 360));

                    Point3D a = new Point3D(x, y, startz);
                    Point3D b = new Point3D(_x, _y, startz);
                    Point3D c = new Point3D(_x, _y, startz - t1);
                    Point3D d = new Point3D(x, y, startz - t1);

                    createRectangle(a, b, c, d, true, vertices, normals, indices, textures);
                }
                // startz carries the current level down the axis, so each section starts where the
                // previous one ended; the sections depend on running in this order.
                startz -= t1;
                #endregion
                #region Poly - Side Unit 2
                // Taper from radius r2 at the top to r1 at the bottom over height t2; top and
                // bottom points are taken at the same two angles.
                for (int i = 0, istep = step; i < 360; i += istep)
                {
                    double x = r2 * System.Math.Cos(angle * i);
                    double y = r2 * System.Math.Sin(angle * i);
                    double _x = r2 * System.Math.Cos(angle * System.Math.Min(i + istep, 360));
                    double _y = r2 * System.Math.Sin(angle * System.Math.Min(i + istep, 360));
                    double _x2 = r1 * System.Math.Cos(angle * i);
                    double _y2 = r1 * System.Math.Sin(angle * i);
                    double _x3 = r1 * System.Math.Cos(angle * System.Math.Min(i + istep, 360));
                    double _y3 = r1 * System.Math.Sin(angle * System.Math.Min(i + istep, 360));

                    Point3D a = new Point3D(x, y, startz);
                    Point3D b = new Point3D(_x, _y, startz);
                    Point3D c = new Point3D(_x3, _y3, startz - t2);
                    Point3D d = new Point3D(_x2, _y2, startz - t2);

                    createRectangle(a, b, c, d, true, vertices, normals, indices, textures);
                }
                startz -= t2;
                #endregion
                #region Poly - Side Unit 3
                // Middle band: a cylinder of radius r1 and length t3.
                for (int i = 0, istep = step; i < 360; i += istep)
                {
                    double x = r1 * System.Math.Cos(angle * i);
                    double y = r1 * System.Math.Sin(angle * i);
                    double _x = r1 * System.Math.Cos(angle * System.Math.Min(i + istep, 360));
                    double _y = r1 * System.Math.Sin(angle * System.Math.Min(i + istep, 360));

                    Point3D a = new Point3D(x, y, startz);
                    Point3D b = new Point3D(_x, _y, startz);
                    Point3D c = new Point3D(_x, _y, startz - t3);
                    Point3D d = new Point3D(x, y, startz - t3);

                    createRectangle(a, b, c, d, true, vertices, normals, indices, textures);
                }
                startz -= t3;
                #endregion
                #region Poly - Side Unit 4
                // Reverse taper, widening from r1 back to r2 over t2 and mirroring the earlier
                // taper.
                for (int i = 0, istep = step; i < 360; i += istep)
                {
                    double x = r1 * System.Math.Cos(angle * i);
                    double y = r1 * System.Math.Sin(angle * i);

                    double _x = r1 * System.Math.Cos(angle * System.Math.Min(i + istep, 360));
                    double _y = r1 * System.Math.Sin(angle * System.Math.Min(i + istep, 360));

                    double _x2 = r2 * System.Math.Cos(angle * i);
                    double _y2 = r2 * System.Math.Sin(angle * i);
                    double _x3 = r2 * System.Math.Cos(angle * System.Math.Min(i + istep, 360));
                    double _y3 = r2 * System.Math.Sin(angle * System.Math.Min(i + istep, 360));

                    Point3D a = new Point3D(x, y, startz);
                    Point3D b = new Point3D(_x, _y, startz);
                    Point3D c = new Point3D(_x3, _y3, startz - t2);
                    Point3D d = new Point3D(_x2, _y2, startz - t2);

                    createRectangle(a, b, c, d, true, vertices, normals, indices, textures);
                }
                startz -= t2;
                #endregion
                #region Poly - Side Unit 1
                // Second end band of radius r2 over t1; after it startz equals -l converted to
                // LinearUnit.
                for (int i = 0, istep = step; i < 360; i += istep)
                {
                    double x = r2 * System.Math.Cos(angle * i);
                    double y = r2 * System.Math.Sin(angle * i);
                    double _x = r2 * System.Math.Cos(angle * System.Math.Min(i + istep, 360));
                    double _y = r2 * System.Math.Sin(angle * System.Math.Min(i + istep, 360));

                    Point3D a = new Point3D(x, y, startz);
                    Point3D b = new Point3D(_x, _y, startz);
                    Point3D c = new Point3D(_x, _y, startz - t1);
                    Point3D d = new Point3D(x, y, startz - t1);

                    createRectangle(a, b, c, d, true, vertices, normals, indices, textures);
                }
                startz -= t1;
                #endregion
                #region Poly - PointList
                // Bottom cap, a fan of radius r2 at the final level that closes the solid.
                for (int i = 0, istep = step; i < 360; i += istep)
                {
                    double x = r2 * System.Math.Cos(angle * i);
                    double y = r2 * System.Math.Sin(angle * i);
                    double _x = r2 * System.Math.Cos(angle * System.Math.Min(i + istep, 360));
                    double _y = r2 * System.Math.Sin(angle * System.Math.Min(i + istep, 360));

                    // The bottom cap uses the opposite winding to the top cap, so it faces -Z by
                    // the cross-product normal.
                    Point3D a = new Point3D(0, 0, startz);
                    Point3D b = new Point3D(_x, _y, startz);
                    Point3D c = new Point3D(x, y, startz);

                    createTriangle(a, b, c, true, vertices, normals, indices, textures);
                }
                #endregion
            }
        }

        #endregion
    }
}
