using SellaVia.Measurement;
using HIT.Project;

namespace HIT.Graphics3D
{
    /// <summary>
    /// A pillar box in metres with a 0.25 m square section. A case 6 line support instead spans the
    /// full slab width B.
    /// </summary>
    class VirtualPillar : VirtualElementBase
    {
        public override double X { get { return GetX(); } }
        public override double Y { get { return GetY(); } }
        public override double Z { get { return GetZ(); } }

        /// <summary>
        /// Used for all three sides of the box.
        /// </summary>
        private const double DIAMETER = 0.25;

        public double LSt { get { return GetLSt(); } }

        #region Helpers

        private double GetX()
        {
            switch (this.Position.Geometry.GeometryCase)
            {
                case Case6SlabGeometrie.ID:
                    if (((HitBearingCase6)this.Position.Bearing.GetComponent<HitBearingCase6>()).PointSupport)
                        return DIAMETER;
                    else
                        return this.Position.Geometry.GetComponent<Case2SlabGeometrie>().B.Value(Linear.m);
                case Case4SlabGeometrie.ID:
                case Case5SlabGeometrie.ID:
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

        /// <summary>
        /// Only case 6 has a column length. All other cases give 0.
        /// </summary>
        private double GetLSt()
        {
            switch (this.Position.Geometry.GeometryCase)
            {
                case Case6SlabGeometrie.ID:
                    var c6Geometry = this.Position.Geometry.GetComponent<Case6SlabGeometrie>();
                    return c6Geometry.LSt.Value(Linear.m);
                default:
                    return 0.0;
            }
        }
        #endregion
    }
}
