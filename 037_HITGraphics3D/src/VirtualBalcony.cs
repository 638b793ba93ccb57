/*
 * Computes the size of a balcony slab, in metres, from the geometry of the current position, which
 * the base class takes from the view controller. X and Z come from the slab width and length of
 * the active geometry case, and Y comes from the height component. OpeningX and OpeningZ give the
 * cut-out, which is non-zero only in Case5. Any case without a matching branch yields 0.
 */
using SellaVia.Common;
using SellaVia.Measurement;
using HIT.Project;
using System.Collections.Generic;

namespace HIT.Graphics3D
{
    public class VirtualBalcony : VirtualElementBase
    {
        public VirtualBalcony() : base() { }

        public VirtualBalcony(IViewController viewController) : base(viewController) { }


        /// <summary>
        /// Each dimension is recomputed from Position on every read and is not cached, so it
        /// follows model changes but needs Position to be set.
        /// </summary>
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

        /// <summary>
        /// Case2, 3, 4 and 6 all read the width through the Case2 slab component. Case5 fetches its
        /// own component but casts it to Case2SlabGeometrie, so the indexer declared on that type
        /// supplies the value.
        /// </summary>
        private double GetX()
        {
            switch (this.Position.Geometry.GeometryCase)
            {
                case "Case6":
                case "Case3":
                case "Case4":
                case "Case2":
                    var c2Geometry = this.Position.Geometry.GetComponentObject<Case2SlabGeometrie>();
                    return c2Geometry[Linear.m];
                case "Case5":
                    var c5Geometry = this.Position.Geometry.GetComponentObject<Case5SlabGeometrie>();
                    return ((Case2SlabGeometrie)c5Geometry)[Linear.m];
                default:
                    return 0.0;
            }
        }

        private double GetY()
        {
            // A geometry without a height component gives a height of 0 instead of failing.
            var heightOffsetGeometry = this.Position.Geometry.GetComponentObject<hHitGeometry>();
            if (heightOffsetGeometry == null) return 0;
            return heightOffsetGeometry.get_h(Linear.m);
        }

        private double GetZ()
        {
            switch (this.Position.Geometry.GeometryCase)
            {
                case "Case6":
                case "Case3":
                case "Case4":
                case "Case2":
                    var c2Geometry = this.Position.Geometry.GetComponentObject<Case2SlabGeometrie>();
                    return c2Geometry.get_L(Linear.m);
                case "Case5":
                    var c5Geometry = this.Position.Geometry.GetComponentObject<Case5SlabGeometrie>();
                    return c5Geometry.get_L(Linear.m);
                default:
                    return 0.0;
            }
        }

        /// <summary>
        /// Only Case5 has an opening: the value from the Case2SlabGeometrie indexer minus the Case5
        /// indexer. For example, 3.0 m minus 1.2 m gives 1.8 m. The Case1 variants listed here also
        /// return 0, as they do through the default branch of GetX and GetZ.
        /// </summary>
        private double GetOpeningX()
        {
            switch (this.Position.Geometry.GeometryCase)
            {
                case "Case6":
                case "Case2":
                case "Case1_1":
                case "Case1_2":
                case "Case1_3":
                case "Case3":
                case "Case4":
                    return 0;
                case "Case5":
                    var geoC5 = this.Position.Geometry.GetComponentObject<Case5SlabGeometrie>();
                    return ((Case2SlabGeometrie)geoC5)[Linear.m] - geoC5[Linear.m];
                default:
                    return 0.0;
            }
        }

        private double GetOpeningZ()
        {
            // Same pattern along Z: length minus Lky. For example, L = 2.5 m and Lky = 1.0 m give
            // an opening of 1.5 m.
            switch (this.Position.Geometry.GeometryCase)
            {
                case "Case6":
                case "Case2":
                case "Case1_1":
                case "Case1_2":
                case "Case1_3":
                case "Case3":
                case "Case4":
                    return 0;
                case "Case5":
                    var geoC5 = this.Position.Geometry.GetComponentObject<Case5SlabGeometrie>();
                    return geoC5.get_L(Linear.m) - geoC5.get_Lky(Linear.m);
                default:
                    return 0.0;
            }
        }

        #endregion

    }
}
