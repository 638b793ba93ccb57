/*
 * Generates a WPF 3D mesh for a straight reinforcing bar: a cylinder of the part's diameter and
 * length running along the Y axis, with an annular cap at each end. Triangulate clears the buffers
 * and builds geometry only when Values is a straight part; anything else, including null, leaves
 * the mesh empty. DegreeStep sets the angular size of each facet. InnerRadius1 and InnerRadius2
 * set the hole left open in the cap at Y = 0 and at the far end.
 */
using HIT.Contract;
using HIT.Data.Graphic.Sc;
using System;
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Media3D;
using SellaVia.Measurement;
using LinearUnit = SellaVia.Measurement.MeasurementUnit<SellaVia.Measurement.Linear>;
using HIT.Contract.Sc;

namespace HIT.Graphics3D
{
    /// <summary>
    /// TensionBar from Sc-Data
    /// </summary>
    internal class TensionBarPartScMesh : MeshGeneratorBase, ITensionBarPartMesh, IMesh
    {
        #region Fields

        /// <summary>
        /// Every registration passes PropertyChanged, so changing any of these properties goes
        /// through the base change handling. DegreeStep defaults to 6, giving 60 facets around the
        /// bar, and both inner radii default to 0, giving solid caps.
        /// </summary>
        public static readonly DependencyProperty ValuesProperty = AHITObject.Register<IScReinforcmentBarPart, TensionBarPartScMesh>("Values", null, PropertyChanged);
        public static readonly DependencyProperty DegreeStepProperty = AHITObject.Register<int, TensionBarPartScMesh>("DegreeStep", 6, PropertyChanged);
        public static readonly DependencyProperty InnerRadius1Property = AHITObject.Register<double, TensionBarPartScMesh>("InnerRadius1", 0.0, PropertyChanged);
        public static readonly DependencyProperty InnerRadius2Property = AHITObject.Register<double, TensionBarPartScMesh>("InnerRadius2", 0.0, PropertyChanged);

        #endregion Fields

        #region Constructor

        public TensionBarPartScMesh() : base()
        {
        }

        /// <summary>
        /// Convenience constructor that assigns the part through the Values dependency property.
        /// </summary>
        public TensionBarPartScMesh(IScReinforcmentBarPart part)
            : this()
        {
            this.Values = part;
        }

        #endregion Constructor

        #region Properties

        #region Values
        /// <summary>
        /// Gets or Sets the Net Part
        /// </summary>
        public IScReinforcmentBarPart Values
        {
            get { return (IScReinforcmentBarPart)GetValue(ValuesProperty); }
            set { SetValue(ValuesProperty, value); }
        }
        #endregion Values

        #region DegreeStep
        public int DegreeStep
        {
            get { return (int)GetValue(DegreeStepProperty); }
            set { SetValue(DegreeStepProperty, value); }
        }
        #endregion DegreeStep

        public double InnerRadius1
        {
            get { return (double)GetValue(InnerRadius1Property); }
            set { SetValue(InnerRadius1Property, value); }
        }
        public double InnerRadius2
        {
            get { return (double)GetValue(InnerRadius2Property); }
            set { SetValue(InnerRadius2Property, value); }
        }
        #endregion Properties

        #region Methods

        protected override Freezable CreateInstanceCore()
        {
            return new TensionBarPartScMesh();
        }

        protected override void Triangulate(DependencyPropertyChangedEventArgs args, Point3DCollection vertices, Vector3DCollection normals, Int32Collection indices, PointCollection textures)
        {
            vertices.Clear();
            normals.Clear();
            indices.Clear();
            textures.Clear();
            var value = Values;
            if (value != null && value is IScReinforcementBarPartStraight)
            {
                triangulateLengthPart((IScReinforcementBarPartStraight)value, vertices, normals, indices, textures);
            }
        }

        /// <summary>
        /// Builds the bar in three passes that share the same angular stepping: the start cap at Y
        /// = 0, the side wall, and the end cap at Y = Length_Part.
        /// </summary>
        private void triangulateLengthPart(IScReinforcementBarPartStraight part, Point3DCollection vertices, Vector3DCollection normals, Int32Collection indices, PointCollection textures)
        {
            double Y_Offset = 0;
            var degreeStep = this.DegreeStep;
            // Degrees-to-radians factor, 2π / 360.
            double num = 6.2831853071795862 / 360.0;

            Point3D p1, p2, p3, p4;

            // Radius and length are converted from millimetres into LinearUnit, while the inner
            // radii are used as stored, without conversion.
            double R_out = MeasurementBase<Linear, MeasurementUnit<Linear>>.Convert(((IScReinforcmentBarPart)part).Diameter / 2, Linear.mm, LinearUnit);
            double Length_Part = MeasurementBase<Linear, MeasurementUnit<Linear>>.Convert(part.Length, Linear.mm, LinearUnit);
            double R_in = InnerRadius1;
            //槽孔
            if (R_out - R_in > 0)
            {
                // A cap is drawn only when the inner radius is below the outer one; otherwise that
                // end stays open. Each step of degreeStep degrees yields one annulus sector
                // between R_in and R_out.
                for (int j = 0; j < 360; j += degreeStep)
                {
                    double x0 = R_out * Math.Cos(num * j);
                    double z0 = R_out * Math.Sin(num * j);
                    // Math.Min clamps a sector's end angle at 360° when 360 is not a multiple of
                    // the step: with step 7, j = 357 gives a final 3° sector, so the ring still
                    // closes.
                    double x1 = R_out * Math.Cos(num * Math.Min(j + degreeStep, 360));
                    double z1 = R_out * Math.Sin(num * Math.Min(j + degreeStep, 360));

                    double x3 = R_in * Math.Cos(num * j);
                    double z3 = R_in * Math.Sin(num * j);
                    double x4 = R_in * Math.Cos(num * Math.Min(j + degreeStep, 360));
                    double z4 = R_in * Math.Sin(num * Math.Min(j + degreeStep, 360));

                    p1 = new Point3D(x3, Y_Offset, z3);
                    p2 = new Point3D(x4, Y_Offset, z4);
                    p3 = new Point3D(x1, Y_Offset, z1);
                    p4 = new Point3D(x0, Y_Offset, z0);

                    // With R_in of 0 both inner corners sit on the axis, so the sector is drawn as
                    // a single triangle instead of a quad with a collapsed edge.
                    if (p1 == p2)
                        createTriangle(p1, p3, p4, true, vertices, normals, indices, textures);
                    else
                        createRectangle(p1, p2, p3, p4, true, vertices, normals, indices, textures);
                }
            }

            // Side wall: one quad per step from y = 0 to y = Length_Part at radius R_out, with no
            // inner surface for the hole.
            for (int j = 0; j < 360; j += degreeStep)
            {
                //计算四边形的四个点
                double x0 = R_out * Math.Cos(num * j);
                double z0 = R_out * Math.Sin(num * j);
                double x1 = R_out * Math.Cos(num * Math.Min(j + degreeStep, 360));
                double z1 = R_out * Math.Sin(num * Math.Min(j + degreeStep, 360));
                p1 = new Point3D(x0, Y_Offset, z0);
                p2 = new Point3D(x1, Y_Offset, z1);
                p3 = new Point3D(x1, Y_Offset + Length_Part, z1);
                p4 = new Point3D(x0, Y_Offset + Length_Part, z0);
                createRectangle(p1, p2, p3, p4, true, vertices, normals, indices, textures);
            }
            // The second cap repeats the first at the far end, using InnerRadius2 and the same
            // vertex order.
            Y_Offset = Length_Part;
            //电孔上盖，锚层钢筋从小开口过
            R_in = InnerRadius2;
            if (R_out - R_in > 0)
            {
                for (int j = 0; j < 360; j += degreeStep)
                {
                    double x0 = R_out * Math.Cos(num * j);
                    double z0 = R_out * Math.Sin(num * j);
                    double x1 = R_out * Math.Cos(num * Math.Min(j + degreeStep, 360));
                    double z1 = R_out * Math.Sin(num * Math.Min(j + degreeStep, 360));

                    double x3 = R_in * Math.Cos(num * j);
                    double z3 = R_in * Math.Sin(num * j);
                    double x4 = R_in * Math.Cos(num * Math.Min(j + degreeStep, 360));
                    double z4 = R_in * Math.Sin(num * Math.Min(j + degreeStep, 360));

                    p1 = new Point3D(x3, Y_Offset, z3);
                    p2 = new Point3D(x4, Y_Offset, z4);
                    p3 = new Point3D(x1, Y_Offset, z1);
                    p4 = new Point3D(x0, Y_Offset, z0);
                    if (p1 == p2)
                        createTriangle(p1, p3, p4, true, vertices, normals, indices, textures);
                    else
                        createRectangle(p1, p2, p3, p4, true, vertices, normals, indices, textures);
                }
            }
        }
        #endregion Methods
    }
}
