/*
 * Builds WPF triangle-mesh geometry for one tension bar part, read from the Values dependency
 * property. The part is either a plain round bar of diameter ds and length Length, or a round
 * conduit of diameter Diameter with rings of thickness T at both ends and an obround channel of
 * width B and height H along its middle. Triangulate, the MeshGeneratorBase override, clears the
 * four output collections and passes them to the builder for the part's shape. The builders append
 * quads and triangles through createRectangle and createTriangle. All dimensions arrive in
 * millimetres and are converted to LinearUnit first; the bar axis is Y and every cross-section
 * lies in the XZ plane. DegreeStep sets the angular resolution of every circular loop, while
 * InnerRadius1 and InnerRadius2 set the hole radii of the plain bar's two end caps.
 */
#region Using Directive

using System;
using System.Windows;

using System.Windows.Media;
using System.Windows.Media.Media3D;

using SellaVia.Measurement;

using HIT.Contract;

using LinearMeasurement = SellaVia.Measurement.MeasurementBase<SellaVia.Measurement.Linear, SellaVia.Measurement.MeasurementUnit<SellaVia.Measurement.Linear>>;

#endregion

namespace HIT.Graphics3D
{
    #region TensionBarPartMesh
    /// <summary>
    /// Tension bar part mesh generator.
    /// </summary>

    internal class TensionBarPartMesh : MeshGeneratorBase, ITensionBarPartMesh
    {
        #region Ctor
        /// <summary>
        /// Ctor.
        /// </summary>

        public TensionBarPartMesh()
        {
        }

        /// <summary>
        /// Ctor.
        /// </summary>
        /// <param name="part">A tension bar part instance to initiate.</param>

        public TensionBarPartMesh(ITensionBarPart part) : this()
        {
            // Assigns through the dependency property rather than a field, so the registered
            // PropertyChanged callback runs for the initial part as well.
            Values = part;
        }
        #endregion

        #region Props

        #region Property Values
        /// <summary>
        /// Keeps the values property for setting and getting datas defining a tension bar part.
        /// </summary>

        public static readonly DependencyProperty ValuesProperty = AHITObject.Register<ITensionBarPart, TensionBarPartMesh>(
        "Values", null, PropertyChanged);

        /// <summary>
        /// Gets or sets a tension bar part instance defining the properties of the managed mesh.
        /// </summary>

        public ITensionBarPart Values
        {
            // With nothing set this returns the registered default, null, and Triangulate then
            // leaves all four collections empty.
            get { return (ITensionBarPart)GetValue(ValuesProperty); }
            // Every property of this class is registered with the same PropertyChanged callback,
            // so a change to any of them reaches it.
            set { SetValue(ValuesProperty, value); }
        }
        #endregion

        #region Property DegreeStep
        /// <summary>
        /// Keeps the DegreeStep property for setting and getting the radial degree step for the mesh.
        /// </summary>

        public static readonly DependencyProperty DegreeStepProperty = AHITObject.Register<int, TensionBarPartMesh>(
        "DegreeStep", 6, PropertyChanged);

        /// <summary>
        /// Gets or sets the radial degree step in the mesh.
        /// </summary>

        public int DegreeStep
        {
            // The registered default is 6, giving 360 / 6 = 60 sectors per full circle. Every loop
            // in both builders advances by this value, so it has to be positive for them to end.
            get { return (int)GetValue(DegreeStepProperty); }
            set { SetValue(DegreeStepProperty, value); }
        }
        #endregion

        #region Property InnerRadius1
        /// <summary>
        /// Keeps the InnerRadius1 property for setting and getting the inner radius of the mesh start.
        /// </summary>

        public static readonly DependencyProperty InnerRadius1Property = AHITObject.Register<double, TensionBarPartMesh>(
        "InnerRadius1", 0, PropertyChanged);

        /// <summary>
        /// Gets or sets the inner radius in the start of the mesh.
        /// </summary>

        public double InnerRadius1
        {
            // The registered default of 0 collapses the inner edge of the start cap onto the axis,
            // so that cap is drawn as a fan of triangles instead of quads.
            get { return (double)GetValue(InnerRadius1Property); }
            set { SetValue(InnerRadius1Property, value); }
        }
        #endregion

        #region Property InnerRadius2
        /// <summary>
        /// Keeps the InnerRadius2 property for setting and getting the inner radius of the mesh end.
        /// </summary>

        public static readonly DependencyProperty InnerRadius2Property = AHITObject.Register<double, TensionBarPartMesh>(
        "InnerRadius2", 0, PropertyChanged);

        /// <summary>
        /// Gets or sets the inner radius in the end of the mesh.
        /// </summary>

        public double InnerRadius2
        {
            // The same rule as InnerRadius1, applied to the cap at the far end, y = p2.
            get { return (double)GetValue(InnerRadius2Property); }
            set { SetValue(InnerRadius2Property, value); }
        }
        #endregion

        #endregion

        #region Methods

        #region CreateInstanceCore
        /// <summary>
        /// When implemented in a derived class, creates a new instance of the <see cref="Freezable"/> derived class.
        /// </summary>
        /// <returns>
        /// The new instance.
        /// </returns>
        protected override Freezable CreateInstanceCore()
        {
            // Freezable cloning asks for a blank instance here before copying property values, so
            // the parameterless constructor is used.
            return new TensionBarPartMesh();
        }
        #endregion

        /// <summary>
        /// Triangulates the mesh geometry.
        /// </summary>
        /// <param name="vertices">The vertices collection to fill.</param>
        /// <param name="normals">The normals collection to fill.</param>
        /// <param name="indices">The indices collection to fill.</param>
        /// <param name="textures">The texture coordinates collection to fill.</param>

        protected override void Triangulate(DependencyPropertyChangedEventArgs args, Point3DCollection vertices, Vector3DCollection normals,
                                            Int32Collection indices, PointCollection textures)
        {
            // Clearing first makes each run replace the earlier geometry instead of adding to it.
            vertices.Clear();
            normals.Clear();
            indices.Clear();
            textures.Clear();

            // Read once into a local so both type checks and both builders see the same instance.
            var part = Values;

            if (part != null)
            {
                // The two checks are independent, not else-if. A part implementing both interfaces
                // gets both shapes appended to the same collections.
                if (part is ITensionBarPartLength)
                {
                    triangulateLengthPart((ITensionBarPartLength)part, vertices, normals, indices, textures);
                }

                if (part is ITensionBarPartConduit)
                {
                    triangulateConduitPart((ITensionBarPartConduit)part, vertices, normals, indices, textures);
                }
            }
        }

        /// <summary>
        /// Triangulates a tension bar length part mesh.
        /// </summary>
        private void triangulateLengthPart(ITensionBarPartLength part, Point3DCollection vertices, Vector3DCollection normals,
                                           Int32Collection indices, PointCollection textures)
        {
            // y is the current position along the bar axis. The first cap and the outer wall start
            // at 0.
            var y = 0D;
            var deg = this.DegreeStep;
            // Multiplying degrees by this factor gives radians for Math.Cos and Math.Sin.
            var radConv = Math.PI / 180D;

            var pt1 = default(Point3D);
            var pt2 = default(Point3D);
            var pt3 = default(Point3D);
            var pt4 = default(Point3D);

            // p1 is the outer radius, half of ds, converted from millimetres. For example, ds = 20
            // mm with LinearUnit in millimetres gives p1 = 10.
            var p1 = LinearMeasurement.Convert(part.ds / 2D, SellaVia.Measurement.Linear.mm, LinearUnit);
            // p2 is the bar length in the mesh unit, and the far cap sits at y = p2.
            var p2 = LinearMeasurement.Convert(part.Length, SellaVia.Measurement.Linear.mm, LinearUnit);
            var r1 = this.InnerRadius1;

            var x1 = 0D;
            var z1 = 0D;
            var x2 = 0D;
            var z2 = 0D;
            var x3 = 0D;
            var z3 = 0D;
            var x4 = 0D;
            var z4 = 0D;

            var i = default(int);

            //
            // close mesh before
            if (p1 - r1 > 0)
            {
                // The start cap is built only when the hole is smaller than the bar (p1 >
                // InnerRadius1). It is an annulus in the plane y = 0, split into one sector per
                // DegreeStep.
                for (i = 0; i < 360; i += deg)
                {
                    x1 = p1 * Math.Cos(radConv * i);
                    z1 = p1 * Math.Sin(radConv * i);
                    // Math.Min clamps the sector end to 360°, so a step that does not divide 360
                    // still closes the circle. With DegreeStep 7 the last sector runs from 357° to
                    // 360°.
                    x2 = p1 * Math.Cos(radConv * Math.Min(i + deg, 360));
                    z2 = p1 * Math.Sin(radConv * Math.Min(i + deg, 360));
                    // x3/z3 and x4/z4 are the same two angles taken on the hole radius r1.
                    x3 = r1 * Math.Cos(radConv * i);
                    z3 = r1 * Math.Sin(radConv * i);
                    x4 = r1 * Math.Cos(radConv * Math.Min(i + deg, 360));
                    z4 = r1 * Math.Sin(radConv * Math.Min(i + deg, 360));

                    // The order is inner start, inner end, outer end, outer start, so each sector
                    // is a quad whose two radial edges lie along the start and end angles.
                    pt1 = new Point3D(x3, y, z3);
                    pt2 = new Point3D(x4, y, z4);
                    pt3 = new Point3D(x2, y, z2);
                    pt4 = new Point3D(x1, y, z1);

                    // With r1 = 0 both inner points are the origin and compare equal. The quad
                    // would repeat a vertex, so a triangle from the centre to the outer chord is
                    // emitted instead.
                    if (pt1 == pt2)
                        createTriangle(pt1, pt3, pt4, true, vertices, normals, indices, textures);
                    else
                        createRectangle(pt1, pt2, pt3, pt4, true, vertices, normals, indices, textures);
                }
            }

            //
            // creating mesh
            for (i = 0; i < 360; i += deg)
            {
                // The outer wall: one quad per sector, stretching the outer chord from y to y +
                // p2.
                x1 = p1 * Math.Cos(radConv * i);
                z1 = p1 * Math.Sin(radConv * i);
                x2 = p1 * Math.Cos(radConv * Math.Min(i + deg, 360));
                z2 = p1 * Math.Sin(radConv * Math.Min(i + deg, 360));

                pt1 = new Point3D(x1, y, z1);
                pt2 = new Point3D(x2, y, z2);
                pt3 = new Point3D(x2, y + p2, z2);
                pt4 = new Point3D(x1, y + p2, z1);

                createRectangle(pt1, pt2, pt3, pt4, true, vertices, normals, indices, textures);
            }

            // Moving y to the far end lets the same cap code run again, now with InnerRadius2 as
            // the hole radius.
            y = p2;
            r1 = this.InnerRadius2;

            //
            // close mesh last
            if (p1 - r1 > 0)
            {
                // End cap at y = p2, built only when p1 > InnerRadius2, in the same vertex order
                // as the start cap.
                for (i = 0; i < 360; i += deg)
                {
                    x1 = p1 * Math.Cos(radConv * i);
                    z1 = p1 * Math.Sin(radConv * i);
                    x2 = p1 * Math.Cos(radConv * Math.Min(i + deg, 360));
                    z2 = p1 * Math.Sin(radConv * Math.Min(i + deg, 360));
                    x3 = r1 * Math.Cos(radConv * i);
                    z3 = r1 * Math.Sin(radConv * i);
                    x4 = r1 * Math.Cos(radConv * Math.Min(i + deg, 360));
                    z4 = r1 * Math.Sin(radConv * Math.Min(i + deg, 360));

                    pt1 = new Point3D(x3, y, z3);
                    pt2 = new Point3D(x4, y, z4);
                    pt3 = new Point3D(x2, y, z2);
                    pt4 = new Point3D(x1, y, z1);

                    // A zero InnerRadius2 collapses the inner chord the same way, giving
                    // triangles.
                    if (pt1 == pt2)
                        createTriangle(pt1, pt3, pt4, true, vertices, normals, indices, textures);
                    else
                        createRectangle(pt1, pt2, pt3, pt4, true, vertices, normals, indices, textures);
                }
            }
        }

        /// <summary>
        /// Triangulates a tension bar conduit part mesh.
        /// </summary>
        private void triangulateConduitPart(ITensionBarPartConduit part, Point3DCollection vertices, Vector3DCollection normals,
                                            Int32Collection indices, PointCollection textures)
        {
            var y = 0D;
            // deg is an int, but the loop counter below is a double, so fractional arc bounds and
            // steps can be mixed with it.
            var deg = this.DegreeStep;
            var radConv = Math.PI / 180D;

            var pt1 = default(Point3D);
            var pt2 = default(Point3D);
            var pt3 = default(Point3D);
            var pt4 = default(Point3D);

            // T is the thickness of the end rings; the inner radius of those rings is p1 - t.
            double t = LinearMeasurement.Convert(part.T, SellaVia.Measurement.Linear.mm, LinearUnit);
            double d = LinearMeasurement.Convert(part.Diameter, SellaVia.Measurement.Linear.mm, LinearUnit);
            // h and b are the height and width of the obround channel. Its straight sides lie at x
            // = ±b/2, and its semicircles have radius b/2 and centres at z = ±(h - b)/2.
            double h = LinearMeasurement.Convert(part.H, SellaVia.Measurement.Linear.mm, LinearUnit);
            double b = LinearMeasurement.Convert(part.B, SellaVia.Measurement.Linear.mm, LinearUnit);
            double l = LinearMeasurement.Convert(part.Length, SellaVia.Measurement.Linear.mm, LinearUnit);
            double hp = LinearMeasurement.Convert(part.InnerLengthPlan, SellaVia.Measurement.Linear.mm, LinearUnit);

            // endCut is the length of the round segment at each end, and skewCut is the length of
            // each transition from circle to obround.
            double endCut = LinearMeasurement.Convert(part.EndLengthCut, SellaVia.Measurement.Linear.mm, LinearUnit);
            double skewCut = LinearMeasurement.Convert(part.SkewLengthCut, SellaVia.Measurement.Linear.mm, LinearUnit);
            // innerCut is computed in millimetres before conversion. It is Length - 2 ×
            // (EndLengthCut + SkewLengthCut), what is left between the two end segments and the
            // two transitions. For example, 200 - 2 × (20 + 15) = 130.
            double innerCut = LinearMeasurement.Convert(part.Length - (2 * (part.EndLengthCut + part.SkewLengthCut)), SellaVia.Measurement.Linear.mm, LinearUnit);

            var x1 = 0D;
            var z1 = 0D;
            var x2 = 0D;
            var z2 = 0D;
            var x3 = 0D;
            var z3 = 0D;
            var x4 = 0D;
            var z4 = 0D;

            // i is a double here because the arc bounds below are fractional angles from
            // Math.Acos.
            var i = default(double);
            var j = default(int);

            // p1 is the outer radius and p2 the inner radius of the end rings.
            var p1 = d / 2D;
            var r1 = Math.Abs(p1 - h / 2);
            var p2 = p1 - t;

            //
            // close mesh before
            if (p1 - p2 > 0)
            {
                // Start ring at y = 0 between p2 and p1, built only when t > 0. If t equals p1,
                // the inner points sit at the origin and triangles are emitted.
                for (i = 0; i < 360; i += deg)
                {
                    x1 = p1 * Math.Cos(radConv * i);
                    z1 = p1 * Math.Sin(radConv * i);
                    x2 = p1 * Math.Cos(radConv * Math.Min(i + deg, 360));
                    z2 = p1 * Math.Sin(radConv * Math.Min(i + deg, 360));
                    x3 = p2 * Math.Cos(radConv * i);
                    z3 = p2 * Math.Sin(radConv * i);
                    x4 = p2 * Math.Cos(radConv * Math.Min(i + deg, 360));
                    z4 = p2 * Math.Sin(radConv * Math.Min(i + deg, 360));

                    pt1 = new Point3D(x3, y, z3);
                    pt2 = new Point3D(x4, y, z4);
                    pt3 = new Point3D(x2, y, z2);
                    pt4 = new Point3D(x1, y, z1);

                    if (pt1 == pt2)
                        createTriangle(pt1, pt3, pt4, true, vertices, normals, indices, textures);
                    else
                        createRectangle(pt1, pt2, pt3, pt4, true, vertices, normals, indices, textures);
                }
            }

            //
            // calc indents for ellipsoid mesh part and body
            var ind1 = Math.Acos(b / 2 / p1) / radConv;
            // ind1 is the angle in degrees where the line x = b/2 meets the outer circle, and
            // Math.Acos gives a number only while b/2 ≤ p1. With p1 = 10 and b = 10, ind1 =
            // acos(0.5) = 60° and ind2 = 30°. For b ≥ 0, ind1 ≤ 90, so 90 + ind2 equals 180 -
            // ind1.
            var ind2 = Math.Abs(90 - ind1);

            //
            // creating ellipsoid mesh part
            //
            // i is start indent for circle
            // j is step of creating mesh circle
            // y is constant end cut indent
            x1 = default(double);
            z1 = default(double);
            x2 = default(double);
            z2 = default(double);

            // The end segment runs along the axis from y = 0 to y = endCut.
            y = 0;
            i = ind1;
            j = deg;

            // Top outer arc, where |x| ≤ b/2: ind1 to 90 + ind2, which is 60° to 120° in the
            // example. The last step is clamped to the bound so the arc ends exactly there.
            while (i < 90 + ind2)
            {
                x1 = p1 * Math.Cos(radConv * i);
                z1 = p1 * Math.Sin(radConv * i);
                x2 = p1 * Math.Cos(radConv * Math.Min(i + j, 90 + ind2));
                z2 = p1 * Math.Sin(radConv * Math.Min(i + j, 90 + ind2));

                pt1 = new Point3D(x1, y, z1);
                pt2 = new Point3D(x2, y, z2);
                pt3 = new Point3D(x2, y + endCut, z2);
                pt4 = new Point3D(x1, y + endCut, z1);

                createRectangle(pt1, pt2, pt3, pt4, true, vertices, normals, indices, textures);

                //
                // next step
                i += j;
            }

            x1 = default(double);
            z1 = default(double);
            x2 = default(double);
            z2 = default(double);

            // Bottom outer arc, 270 - ind2 to 270 + ind2, which is 240° to 300° in the example. It
            // mirrors the top arc across the X axis.
            i = 270 - ind2;
            j = deg;

            while (i < 270 + ind2)
            {
                x1 = p1 * Math.Cos(radConv * i);
                z1 = p1 * Math.Sin(radConv * i);
                x2 = p1 * Math.Cos(radConv * Math.Min(i + j, 270 + ind2));
                z2 = p1 * Math.Sin(radConv * Math.Min(i + j, 270 + ind2));

                pt1 = new Point3D(x1, y, z1);
                pt2 = new Point3D(x2, y, z2);
                pt3 = new Point3D(x2, y + endCut, z2);
                pt4 = new Point3D(x1, y + endCut, z1);

                createRectangle(pt1, pt2, pt3, pt4, true, vertices, normals, indices, textures);

                //
                // next step
                i += j;
            }

            // From here on y is endCut, where the start transition begins.
            y += endCut;

            //
            // calc indents for ellipsoid body mesh 
            r1 = Math.Abs(p1 - h / 2);

            //
            // creating mesh for ellipsoid body
            //
            // i is start indent for circle
            // j is step of creating mesh circle
            // y is constant end cut indent
            x1 = default(double);
            z1 = default(double);
            x2 = default(double);
            z2 = default(double);
            x3 = default(double);
            z3 = default(double);
            x4 = default(double);
            z4 = default(double);

            var k = 0d;
            // k walks the obround's top semicircle while i walks the matching top outer arc, so
            // each quad joins two curves with different step sizes.
            i = ind1;
            j = deg;

            // w spreads the outer arc's 2 × ind2 degrees over the 180 / j steps of the semicircle,
            // so both ends reach their bounds together. With j = 6 and ind2 = 30, w = 60 / 30 =
            // 2°, giving 30 quads whose outer edge moves 2° and inner edge 6° each.
            var w = (2D * ind2) / (180D / j);

            // Each quad joins an outer-circle chord at y to a chord of the semicircle at y +
            // skewCut, sweeping the round outside into the obround shape.
            while (k < 180)
            {
                x1 = p1 * Math.Cos(radConv * i);
                z1 = p1 * Math.Sin(radConv * i);
                x2 = p1 * Math.Cos(radConv * Math.Min(i + w, 90 + ind2));
                z2 = p1 * Math.Sin(radConv * Math.Min(i + w, 90 + ind2));

                x3 = b / 2 * Math.Cos(radConv * k);
                z3 = b / 2 * Math.Sin(radConv * k);
                x4 = b / 2 * Math.Cos(radConv * Math.Min(k + j, 180));
                z4 = b / 2 * Math.Sin(radConv * Math.Min(k + j, 180));

                pt1 = new Point3D(x1, y, z1);
                pt2 = new Point3D(x2, y, z2);
                // The semicircle of radius b/2 is lifted by (h - b)/2, so it becomes the top end
                // of the obround.
                pt3 = new Point3D(x4, y + skewCut, z4 + ((h - b) / 2));
                pt4 = new Point3D(x3, y + skewCut, z3 + ((h - b) / 2));

                createRectangle(pt1, pt2, pt3, pt4, true, vertices, normals, indices, textures);

                //
                // next step
                k += j;
                // i advances by w, not j, keeping the outer arc in step with k.
                i += w;
            }

            //
            // creating mesh for ellipsoid body
            //
            // i is start indent for circle
            // j is step of creating mesh circle
            // y is constant end cut indent
            x1 = default(double);
            z1 = default(double);
            x2 = default(double);
            z2 = default(double);
            x3 = default(double);
            z3 = default(double);
            x4 = default(double);
            z4 = default(double);

            // Bottom half of the transition: k runs from 180° to 360° and i runs over the bottom
            // outer arc, with the semicircle lowered by (h - b)/2.
            k = 180;
            i = 270 - ind2;
            j = deg;

            // Same spread as before, because the bottom arc also spans 2 × ind2 degrees.
            w = (2D * ind2) / (180D / j);

            while (k < 360)
            {
                x1 = p1 * Math.Cos(radConv * i);
                z1 = p1 * Math.Sin(radConv * i);
                x2 = p1 * Math.Cos(radConv * Math.Min(i + w, 270 + ind2));
                z2 = p1 * Math.Sin(radConv * Math.Min(i + w, 270 + ind2));

                x3 = b / 2 * Math.Cos(radConv * k);
                z3 = b / 2 * Math.Sin(radConv * k);
                x4 = b / 2 * Math.Cos(radConv * Math.Min(k + j, 360));
                z4 = b / 2 * Math.Sin(radConv * Math.Min(k + j, 360));

                pt1 = new Point3D(x1, y, z1);
                pt2 = new Point3D(x2, y, z2);
                pt3 = new Point3D(x4, y + skewCut, z4 - ((h - b) / 2));
                pt4 = new Point3D(x3, y + skewCut, z3 - ((h - b) / 2));

                createRectangle(pt1, pt2, pt3, pt4, true, vertices, normals, indices, textures);

                //
                // next step
                k += j;
                i += w;
            }

            // Back to y = 0 to fill the two side arcs of the end segment, which the top and bottom
            // arcs left open.
            y = 0;

            //
            // creating mesh for circle sides of the end
            //
            // i is start indent for circle
            // j is step of creating mesh circle
            // y is start of the part
            x1 = default(double);
            z1 = default(double);
            x2 = default(double);
            z2 = default(double);

            // Left outer arc, 90 + ind2 to 270 - ind2, which is 120° to 240° in the example.
            i = 90 + ind2;
            j = deg;

            while (i < 270 - ind2)
            {
                x1 = p1 * Math.Cos(radConv * i);
                z1 = p1 * Math.Sin(radConv * i);
                x2 = p1 * Math.Cos(radConv * Math.Min(i + j, 270 - ind2));
                z2 = p1 * Math.Sin(radConv * Math.Min(i + j, 270 - ind2));

                pt1 = new Point3D(x1, y, z1);
                pt2 = new Point3D(x2, y, z2);
                pt3 = new Point3D(x2, y + endCut, z2);
                pt4 = new Point3D(x1, y + endCut, z1);

                createRectangle(pt1, pt2, pt3, pt4, true, vertices, normals, indices, textures);

                //
                // next step
                i += j;
            }

            //
            // creating mesh for circle sides of the end
            //
            // i is start indent for circle
            // j is step of creating mesh circle
            // y is start of the part
            x1 = default(double);
            z1 = default(double);
            x2 = default(double);
            z2 = default(double);

            // Right outer arc, -90 + ind2 to 90 - ind2, which is -60° to 60° in the example.
            // Together the four arcs cover the whole outer circle over the end segment.
            i = -90 + ind2;
            j = deg;

            while (i < 90 - ind2)
            {
                x1 = p1 * Math.Cos(radConv * i);
                z1 = p1 * Math.Sin(radConv * i);
                x2 = p1 * Math.Cos(radConv * Math.Min(i + j, 90 - ind2));
                z2 = p1 * Math.Sin(radConv * Math.Min(i + j, 90 - ind2));

                pt1 = new Point3D(x1, y, z1);
                pt2 = new Point3D(x2, y, z2);
                pt3 = new Point3D(x2, y + endCut, z2);
                pt4 = new Point3D(x1, y + endCut, z1);

                createRectangle(pt1, pt2, pt3, pt4, true, vertices, normals, indices, textures);

                //
                // next step
                i += j;
            }

            // Back to the start of the transition, now for its two flat sides.
            y += endCut;

            //
            // close mesh side
            r1 = Math.Abs(p1 - h / 2);

            // 
            // calculate half of b for side cap
            var r2 = b / 2;

            // o walks a half turn from -90° to 90°. The sine of o places points along the straight
            // side x = b/2, from z = -(h - b)/2 to (h - b)/2, packed closer near both ends.
            var o = -90d;
            // The right outer arc runs from -ind1 to ind1, the same arc the end segment covered
            // from -90 + ind2 to 90 - ind2.
            i = -ind1;
            j = deg;

            // pw2 spreads that arc's 180 - 2 × ind2 degrees over 180 / j steps. In the example
            // this is (180 - 60) / 30 = 4°.
            var pw2 = (180 - 2D * ind2) / (180D / j);

            // The condition is inclusive, so this loop runs one step more than the half-open
            // loops. On that last step both o + j and i + pw2 are clamped to their bounds.
            while (o <= 90)
            {
                x1 = p1 * Math.Cos(radConv * i);
                z1 = p1 * Math.Sin(radConv * i);
                x2 = p1 * Math.Cos(radConv * Math.Min(i + pw2, ind1));
                z2 = p1 * Math.Sin(radConv * Math.Min(i + pw2, ind1));

                z3 = (h - b) / 2 * Math.Sin(radConv * o);
                z4 = (h - b) / 2 * Math.Sin(radConv * Math.Min(o + j, 90));

                pt1 = new Point3D(x1, y, z1);
                pt2 = new Point3D(x2, y, z2);
                // Both inner points share x = r2 = b/2 at y + skewCut, so this edge lies on the
                // straight side of the obround.
                pt3 = new Point3D(r2, y + skewCut, z4);
                pt4 = new Point3D(r2, y + skewCut, z3);

                createRectangle(pt1, pt2, pt3, pt4, true, vertices, normals, indices, textures);

                //
                // next step
                o += j;
                i += pw2;
            }

            //
            // close mesh side
            r2 = -r2;

            // Mirror for the left side. The straight edge sits at x = -b/2, o runs from 90° to
            // 270° so its sine falls from 1 to -1, and the outer arc runs from 90 + ind2 to 180 +
            // ind1.
            o = 90;
            i = 90 + ind2;
            j = deg;

            pw2 = (180 - 2D * ind2) / (180D / j);

            while (o <= 270)
            {
                x1 = p1 * Math.Cos(radConv * i);
                z1 = p1 * Math.Sin(radConv * i);
                x2 = p1 * Math.Cos(radConv * Math.Min(i + pw2, 180 + ind1));
                z2 = p1 * Math.Sin(radConv * Math.Min(i + pw2, 180 + ind1));

                z3 = (h - b) / 2 * Math.Sin(radConv * o);
                z4 = (h - b) / 2 * Math.Sin(radConv * Math.Min(o + j, 270));

                pt1 = new Point3D(x1, y, z1);
                pt2 = new Point3D(x2, y, z2);
                pt3 = new Point3D(r2, y + skewCut, z4);
                pt4 = new Point3D(r2, y + skewCut, z3);

                createRectangle(pt1, pt2, pt3, pt4, true, vertices, normals, indices, textures);

                //
                // next step
                o += j;
                i += pw2;
            }

            // y is now endCut + skewCut, the start of the middle section.
            y += skewCut;

            //
            // creating mesh for conduit wall side 1
            pt1 = new Point3D(b / 2, y, -(h - b) / 2);
            pt2 = new Point3D(b / 2, y + innerCut, -(h - b) / 2);
            pt3 = new Point3D(b / 2, y + innerCut, (h - b) / 2);
            pt4 = new Point3D(b / 2, y, (h - b) / 2);

            // Flat channel wall on x = b/2, between z = -(h - b)/2 and (h - b)/2, running innerCut
            // along the axis.
            createRectangle(pt1, pt2, pt3, pt4, true, vertices, normals, indices, textures);

            // creating mesh for conduit wall side 2
            pt1 = new Point3D(-b / 2, y, -(h - b) / 2);
            pt2 = new Point3D(-b / 2, y + innerCut, -(h - b) / 2);
            pt3 = new Point3D(-b / 2, y + innerCut, (h - b) / 2);
            pt4 = new Point3D(-b / 2, y, (h - b) / 2);

            // Same flat wall on x = -b/2.
            createRectangle(pt1, pt2, pt3, pt4, true, vertices, normals, indices, textures);

            //
            // creating mesh for conduit wall side 3
            x1 = default(double);
            z1 = default(double);
            x2 = default(double);
            z2 = default(double);
            x3 = default(double);
            z3 = default(double);
            x4 = default(double);
            z4 = default(double);

            // Top semicircle of the obround, centred at z = (h - b)/2, swept along innerCut one
            // sector per step.
            i = 0;
            j = deg;

            while (i < 180)
            {
                x1 = b / 2 * Math.Cos(radConv * i);
                z1 = b / 2 * Math.Sin(radConv * i);
                x2 = b / 2 * Math.Cos(radConv * Math.Min(i + j, 180));
                z2 = b / 2 * Math.Sin(radConv * Math.Min(i + j, 180));

                pt1 = new Point3D(x1, y, z1 + ((h - b) / 2));
                pt2 = new Point3D(x2, y, z2 + ((h - b) / 2));
                pt3 = new Point3D(x2, y + innerCut, z2 + ((h - b) / 2));
                pt4 = new Point3D(x1, y + innerCut, z1 + ((h - b) / 2));

                createRectangle(pt1, pt2, pt3, pt4, true, vertices, normals, indices, textures);

                //
                // next step
                i += j;
            }

            //
            // creating mesh for conduit wall side 4
            x1 = default(double);
            z1 = default(double);
            x2 = default(double);
            z2 = default(double);
            x3 = default(double);
            z3 = default(double);
            x4 = default(double);
            z4 = default(double);

            // Bottom semicircle, centred at z = -(h - b)/2, covering 180° to 360°.
            i = 180;
            j = deg;

            while (i < 360)
            {
                x1 = b / 2 * Math.Cos(radConv * i);
                z1 = b / 2 * Math.Sin(radConv * i);
                x2 = b / 2 * Math.Cos(radConv * Math.Min(i + j, 360));
                z2 = b / 2 * Math.Sin(radConv * Math.Min(i + j, 360));

                pt1 = new Point3D(x1, y, z1 - ((h - b) / 2));
                pt2 = new Point3D(x2, y, z2 - ((h - b) / 2));
                pt3 = new Point3D(x2, y + innerCut, z2 - ((h - b) / 2));
                pt4 = new Point3D(x1, y + innerCut, z1 - ((h - b) / 2));

                createRectangle(pt1, pt2, pt3, pt4, true, vertices, normals, indices, textures);

                //
                // next step
                i += j;
            }

            // y moves to the start of the far transition, endCut + skewCut + innerCut.
            y = y + innerCut;

            //
            // calc indents for ellipsoid mesh part and body
            var ind3 = Math.Acos(b / 2 / p1) / radConv;
            // This is the same formula as ind1 and ind2, and p1 and b are unchanged, so ind3 and
            // ind4 equal them.
            var ind4 = Math.Abs(90 - ind3);

            //
            // creating mesh for ellipsoid body
            //
            // i is start indent for circle
            // j is step of creating mesh circle
            // y is constant skew cut indent
            x1 = default(double);
            z1 = default(double);
            x2 = default(double);
            z2 = default(double);
            x3 = default(double);
            z3 = default(double);
            x4 = default(double);
            z4 = default(double);

            o = 0;
            i = ind3;
            j = deg;

            // pw equals w from the start transition, for example 2° for j = 6 and ind4 = 30.
            var pw = (2D * ind4) / (180D / j);

            while (o < 180)
            {
                x1 = p1 * Math.Cos(radConv * i);
                z1 = p1 * Math.Sin(radConv * i);
                // The outer edge advances by pw, in step with i.
                x2 = p1 * Math.Cos(radConv * Math.Min(i + pw, 90 + ind4));
                z2 = p1 * Math.Sin(radConv * Math.Min(i + pw, 90 + ind4));

                x3 = b / 2 * Math.Cos(radConv * o);
                z3 = b / 2 * Math.Sin(radConv * o);
                x4 = b / 2 * Math.Cos(radConv * Math.Min(o + j, 180));
                z4 = b / 2 * Math.Sin(radConv * Math.Min(o + j, 180));

                // The y values are swapped relative to the start transition. The outer circle sits
                // at y + skewCut and the obround at y, so the shape mirrors the start about the
                // middle.
                pt1 = new Point3D(x1, y + skewCut, z1);
                pt2 = new Point3D(x2, y + skewCut, z2);
                pt3 = new Point3D(x4, y, z4 + ((h - b) / 2));
                pt4 = new Point3D(x3, y, z3 + ((h - b) / 2));

                createRectangle(pt1, pt2, pt3, pt4, true, vertices, normals, indices, textures);

                //
                // next step
                o += j;
                i += pw;
            }

            //
            // creating mesh for ellipsoid body
            //
            // i is start indent for circle
            // j is step of creating mesh circle
            // y is constant skew cut indent
            x1 = default(double);
            z1 = default(double);
            x2 = default(double);
            z2 = default(double);
            x3 = default(double);
            z3 = default(double);
            x4 = default(double);
            z4 = default(double);

            j = deg;
            // Bottom half of the far transition, using the same bounds as the start one.
            o = 180;
            i = 270 - ind4;

            pw = (2D * ind4) / (180D / j);

            while (o < 360)
            {
                x1 = p1 * Math.Cos(radConv * i);
                z1 = p1 * Math.Sin(radConv * i);
                x2 = p1 * Math.Cos(radConv * Math.Min(i + pw, 270 + ind4));
                z2 = p1 * Math.Sin(radConv * Math.Min(i + pw, 270 + ind4));

                x3 = b / 2 * Math.Cos(radConv * o);
                z3 = b / 2 * Math.Sin(radConv * o);
                x4 = b / 2 * Math.Cos(radConv * Math.Min(o + j, 360));
                z4 = b / 2 * Math.Sin(radConv * Math.Min(o + j, 360));

                pt1 = new Point3D(x1, y + skewCut, z1);
                pt2 = new Point3D(x2, y + skewCut, z2);
                pt3 = new Point3D(x4, y, z4 - ((h - b) / 2));
                pt4 = new Point3D(x3, y, z3 - ((h - b) / 2));

                createRectangle(pt1, pt2, pt3, pt4, true, vertices, normals, indices, textures);

                //
                // next step
                o += j;
                i += pw;
            }

            // y2 is where the far end segment begins, right after the far transition.
            var y2 = y + skewCut;

            //
            // creating ellipsoid mesh part
            //
            // i is start indent for circle
            // j is step of creating mesh circle
            // y2 is constant skew cut indent
            x1 = default(double);
            z1 = default(double);
            x2 = default(double);
            z2 = default(double);

            i = ind3;
            j = deg;

            while (i < 90 + ind4)
            {
                x1 = p1 * Math.Cos(radConv * i);
                z1 = p1 * Math.Sin(radConv * i);
                x2 = p1 * Math.Cos(radConv * Math.Min(i + j, 90 + ind4));
                z2 = p1 * Math.Sin(radConv * Math.Min(i + j, 90 + ind4));

                // The end segment spans y2 to y2 + endCut. The point order puts the far edge
                // first, reversed from the start segment.
                pt1 = new Point3D(x1, y2 + endCut, z1);
                pt2 = new Point3D(x2, y2 + endCut, z2);
                pt3 = new Point3D(x2, y2, z2);
                pt4 = new Point3D(x1, y2, z1);

                createRectangle(pt1, pt2, pt3, pt4, true, vertices, normals, indices, textures);

                //
                // next step
                i += j;
            }

            x1 = default(double);
            z1 = default(double);
            x2 = default(double);
            z2 = default(double);

            // Bottom outer arc of the far end segment.
            i = 270 - ind4;
            j = deg;

            while (i < 270 + ind4)
            {
                x1 = p1 * Math.Cos(radConv * i);
                z1 = p1 * Math.Sin(radConv * i);
                x2 = p1 * Math.Cos(radConv * Math.Min(i + j, 270 + ind4));
                z2 = p1 * Math.Sin(radConv * Math.Min(i + j, 270 + ind4));

                pt1 = new Point3D(x1, y2 + endCut, z1);
                pt2 = new Point3D(x2, y2 + endCut, z2);
                pt3 = new Point3D(x2, y2, z2);
                pt4 = new Point3D(x1, y2, z1);

                createRectangle(pt1, pt2, pt3, pt4, true, vertices, normals, indices, textures);

                //
                // next step
                i += j;
            }

            //
            // close mesh side
            r2 = b / 2;

            // Far-end side closings mirror the start ones. The outer arc is at y + skewCut and the
            // straight side x = b/2 is at y.
            o = -90;
            i = -ind3;
            j = deg;

            pw2 = (180 - 2D * ind4) / (180D / j);

            while (o <= 90)
            {
                x1 = p1 * Math.Cos(radConv * i);
                z1 = p1 * Math.Sin(radConv * i);
                x2 = p1 * Math.Cos(radConv * Math.Min(i + pw2, ind3));
                z2 = p1 * Math.Sin(radConv * Math.Min(i + pw2, ind3));

                z3 = (h - b) / 2 * Math.Sin(radConv * o);
                z4 = (h - b) / 2 * Math.Sin(radConv * Math.Min(o + j, 90));

                pt1 = new Point3D(x1, y + skewCut, z1);
                pt2 = new Point3D(x2, y + skewCut, z2);
                pt3 = new Point3D(r2, y, z4);
                pt4 = new Point3D(r2, y, z3);

                createRectangle(pt1, pt2, pt3, pt4, true, vertices, normals, indices, textures);

                //
                // next step
                o += j;
                i += pw2;
            }

            //
            // close mesh side
            r2 = -r2;

            // Left side of the far transition, with x = -b/2.
            o = 90;
            i = 90 + ind4;
            j = deg;

            pw2 = (180 - 2D * ind4) / (180D / j);

            while (o <= 270)
            {
                x1 = p1 * Math.Cos(radConv * i);
                z1 = p1 * Math.Sin(radConv * i);
                x2 = p1 * Math.Cos(radConv * Math.Min(i + pw2, 180 + ind3));
                z2 = p1 * Math.Sin(radConv * Math.Min(i + pw2, 180 + ind3));

                z3 = (h - b) / 2 * Math.Sin(radConv * o);
                z4 = (h - b) / 2 * Math.Sin(radConv * Math.Min(o + j, 270));

                pt1 = new Point3D(x1, y + skewCut, z1);
                pt2 = new Point3D(x2, y + skewCut, z2);
                pt3 = new Point3D(r2, y, z4);
                pt4 = new Point3D(r2, y, z3);

                createRectangle(pt1, pt2, pt3, pt4, true, vertices, normals, indices, textures);

                //
                // next step
                o += j;
                i += pw2;
            }

            // y now equals y2, so the side arcs below line up with the top and bottom arcs built
            // from y2.
            y += skewCut;

            //
            // creating mesh for circle sides of the end
            //
            // i is start indent for circle
            // j is step of creating mesh circle
            // y is constant skew cut indent
            x1 = default(double);
            z1 = default(double);
            x2 = default(double);
            z2 = default(double);

            // Left outer arc of the far end segment.
            i = 90 + ind4;
            j = deg;

            while (i < 270 - ind4)
            {
                x1 = p1 * Math.Cos(radConv * i);
                z1 = p1 * Math.Sin(radConv * i);
                x2 = p1 * Math.Cos(radConv * Math.Min(i + j, 270 - ind4));
                z2 = p1 * Math.Sin(radConv * Math.Min(i + j, 270 - ind4));

                pt1 = new Point3D(x1, y + endCut, z1);
                pt2 = new Point3D(x2, y + endCut, z2);
                pt3 = new Point3D(x2, y, z2);
                pt4 = new Point3D(x1, y, z1);

                createRectangle(pt1, pt2, pt3, pt4, true, vertices, normals, indices, textures);

                //
                // next step
                i += j;
            }

            //
            // creating mesh for circle sides of the end
            //
            // i is start indent for circle
            // j is step of creating mesh circle
            // y is constant skew cut indent
            x1 = default(double);
            z1 = default(double);
            x2 = default(double);
            z2 = default(double);

            // Right outer arc of the far end segment.
            i = -90 + ind4;
            j = deg;

            while (i < 90 - ind4)
            {
                x1 = p1 * Math.Cos(radConv * i);
                z1 = p1 * Math.Sin(radConv * i);
                x2 = p1 * Math.Cos(radConv * Math.Min(i + j, 90 - ind4));
                z2 = p1 * Math.Sin(radConv * Math.Min(i + j, 90 - ind4));

                pt1 = new Point3D(x1, y + endCut, z1);
                pt2 = new Point3D(x2, y + endCut, z2);
                pt3 = new Point3D(x2, y, z2);
                pt4 = new Point3D(x1, y, z1);

                createRectangle(pt1, pt2, pt3, pt4, true, vertices, normals, indices, textures);

                //
                // next step
                i += j;
            }

            // y is now endCut + skewCut + innerCut + skewCut + endCut. In millimetres this sum
            // equals Length.
            y += endCut;

            //
            // close mesh end
            var pr1 = p1 - t;

            // pr1 equals p2, so the far ring has the same radii as the start ring. It is built
            // only when t > 0.
            if (p1 - pr1 > 0)
            {
                for (i = 0; i < 360; i += deg)
                {
                    x1 = p1 * Math.Cos(radConv * i);
                    z1 = p1 * Math.Sin(radConv * i);
                    x2 = p1 * Math.Cos(radConv * Math.Min(i + deg, 360));
                    z2 = p1 * Math.Sin(radConv * Math.Min(i + deg, 360));
                    x3 = pr1 * Math.Cos(radConv * i);
                    z3 = pr1 * Math.Sin(radConv * i);
                    x4 = pr1 * Math.Cos(radConv * Math.Min(i + deg, 360));
                    z4 = pr1 * Math.Sin(radConv * Math.Min(i + deg, 360));

                    pt1 = new Point3D(x3, y, z3);
                    pt2 = new Point3D(x4, y, z4);
                    pt3 = new Point3D(x2, y, z2);
                    pt4 = new Point3D(x1, y, z1);

                    // If t equals p1 the inner points collapse to the origin, so a triangle
                    // replaces the quad as in the start ring.
                    if (pt1 == pt2)
                        createTriangle(pt1, pt3, pt4, true, vertices, normals, indices, textures);
                    else
                        createRectangle(pt1, pt2, pt3, pt4, true, vertices, normals, indices, textures);
                }
            }
        }
        #endregion
    }
    #endregion
}
