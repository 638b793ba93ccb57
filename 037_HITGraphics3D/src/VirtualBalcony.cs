using SellaVia.Common;
using SellaVia.Measurement;
using HIT.Project;
using System.Collections.Generic;

namespace HIT.Graphics3D
{
    /// <summary>
    /// Balcony size in metres, taken from the position's slab geometry. X is the width B, Z is the
    /// length L and Y is the height h.
    /// </summary>
    public class VirtualBalcony : VirtualElementBase
    {
        public VirtualBalcony() : base() { }

        public VirtualBalcony(IViewController viewController) : base(viewController) { }


        public override double X { get { return GetX(); } }
        public override double Y { get { return GetY(); } }

        public override double Z { get { return GetZ(); } }

        public List<IBearingData> Bearings
        {
            get
            {
                return this.Position.Bearing.Components;
            }
        }

        /// <summary>
        /// Breite der Öffnung Balkon X-Achse
        /// </summary>
        public double OpeningX { get { return GetOpeningX(); } }

        /// <summary>
        /// Breite der Öffnung Balkon Z-Achse
        /// </summary>
        public double OpeningZ { get { return GetOpeningZ(); } }


        #region Methods

        private double GetX()
        {
            // Cases 3, 4 and 6 read the Case2SlabGeometrie component, so their geometry must carry
            // one. Case 5 has its own type. Every other case, including the 1.x cases, gives 0.
            switch (this.Position.Geometry.GeometryCase)
            {
                case Case6SlabGeometrie.ID:
                case Case3SlabGeometrie.ID:
                case Case4SlabGeometrie.ID:
                case Case2SlabGeometrie.ID:
                    var c2Geometry = this.Position.Geometry.GetComponent<Case2SlabGeometrie>();
                    return c2Geometry.B.Value(Linear.m);
                case Case5SlabGeometrie.ID:
                    var c5Geometry = this.Position.Geometry.GetComponent<Case5SlabGeometrie>();
                    return c5Geometry.B.Value(Linear.m);
                default:
                    return 0.0;
            }
        }

        private double GetY()
        {
            var heightOffsetGeometry = this.Position.Geometry.GetComponent<hHitGeometry>();
            // A geometry without a height component gives 0 instead of failing.
            if (heightOffsetGeometry == null) return 0;
            return heightOffsetGeometry.h.Value(Linear.m);
        }

        private double GetZ()
        {
            switch (this.Position.Geometry.GeometryCase)
            {
                case Case6SlabGeometrie.ID:
                case Case3SlabGeometrie.ID:
                case Case4SlabGeometrie.ID:
                case Case2SlabGeometrie.ID:
                    var c2Geometry = this.Position.Geometry.GetComponent<Case2SlabGeometrie>();
                    return c2Geometry.L.Value(Linear.m);
                case Case5SlabGeometrie.ID:
                    var c5Geometry = this.Position.Geometry.GetComponent<Case5SlabGeometrie>();
                    return c5Geometry.L.Value(Linear.m);
                default:
                    return 0.0;
            }
        }

        /// <summary>
        /// Only case 5 has an opening. Its width is B minus Lkx, so B 3.0 m and Lkx 1.8 m give 1.2
        /// m. All other cases give 0.
        /// </summary>
        private double GetOpeningX()
        {
            switch (this.Position.Geometry.GeometryCase)
            {
                case Case6SlabGeometrie.ID:
                case Case2SlabGeometrie.ID:
                case Case1_1SlabGeometrie.ID:
                case Case1_2SlabGeometrie.ID:
                case Case1_3SlabGeometrie.ID:
                case Case3SlabGeometrie.ID:
                case Case4SlabGeometrie.ID:
                    return 0;
                case Case5SlabGeometrie.ID:
                    var geoC5 = this.Position.Geometry.GetComponent<Case5SlabGeometrie>();
                    return geoC5.B.Value(Linear.m) - geoC5.Lkx.Value(Linear.m);
                default:
                    return 0.0;
            }
        }

        /// <summary>
        /// Case 5 opening depth is L minus Lky, so L 2.5 m and Lky 1.5 m give 1.0 m. All other
        /// cases give 0.
        /// </summary>
        private double GetOpeningZ()
        {
            switch (this.Position.Geometry.GeometryCase)
            {
                case Case6SlabGeometrie.ID:
                case Case2SlabGeometrie.ID:
                case Case1_1SlabGeometrie.ID:
                case Case1_2SlabGeometrie.ID:
                case Case1_3SlabGeometrie.ID:
                case Case3SlabGeometrie.ID:
                case Case4SlabGeometrie.ID:
                    return 0;
                case Case5SlabGeometrie.ID:
                    var geoC5 = this.Position.Geometry.GetComponent<Case5SlabGeometrie>();
                    return geoC5.L.Value(Linear.m) - geoC5.Lky.Value(Linear.m);
                default:
                    return 0.0;
            }
        }

        #endregion

    }
}
