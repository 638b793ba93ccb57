/*
 * Gives the box size of a pillar in metres. Y and Z are always 0.25, and X is 0.25 in Case4 and
 * Case5 and for Case6 point supports. For a Case6 without point support, X is the slab width. LSt
 * reads the value of the Case6 geometry component and is 0 in every other case.
 */
using SellaVia.Measurement;
using HIT.Project;

namespace HIT.Graphics3D
{
    class VirtualPillar : VirtualElementBase
    {
        public override double X { get { return GetX(); } }
        public override double Y { get { return GetY(); } }
        public override double Z { get { return GetZ(); } }

        private const double DIAMETER = 0.25;

        public double LSt { get { return GetLSt(); } }

        #region Helpers

        private double GetX()
        {
            switch (this.Position.Geometry.GeometryCase)
            {
                case "Case6":
                    // The Case6 bearing component decides the shape. When PointSupport is false, X
                    // takes the width from the Case2 slab component, for example 3.5. Cases not
                    // listed give X = 0 while Y and Z stay 0.25.
                    if (((HitBearingCase6)this.Position.Bearing.GetComponent<HitBearingCase6>()).PointSupport)
                        return DIAMETER;
                    else
                        return this.Position.Geometry.GetComponentObject<Case2SlabGeometrie>()[Linear.m];
                case "Case4":
                case "Case5":
                    return DIAMETER;
                default:
                    return 0.0;
            }
        }

        private double GetY()
        {
            return DIAMETER;
        }

        private double GetZ()
        {
            return DIAMETER;
        }

        private double GetLSt()
        {
            switch (this.Position.Geometry.GeometryCase)
            {
                case "Case6":
                    var c6Geometry = this.Position.Geometry.GetComponentObject<Case6SlabGeometrie>();
                    return c6Geometry[Linear.m];
                default:
                    return 0.0;
            }
        }
        #endregion
    }
}
