/*
 * Derives the dimensions and open sides of a slab from the case named by
 * Position.Geometry.GeometryCase. Each public property recomputes its value on every read by
 * switching on that case string and reading the matching geometry component in metres, with
 * Graphic3DManager.GetHITElementDepth and DEFAULTDEPTH added as margins. For Case3 and Case4 the
 * width and depth are built on the opening size, so X and Z depend on GetOpeningX and GetOpeningZ.
 * A case name that a switch does not list gives 0, false or OpeningType.NULL.
 */
using HIT.Contract;
using HIT.Contract.Sc;
using HIT.Project;
using SellaVia.Common;
using SellaVia.Measurement;
using System.Windows;

namespace HIT.Graphics3D
{
    public class VirtualSlab : VirtualElementBase
    {
        /// <summary>
        /// Decke - Konstanten
        /// </summary>
        public const double	DEFAULTDEPTH		=  1.200; /* 120 cm */

        public VirtualSlab()
            : base()
        {
        }

        public VirtualSlab(IViewController viewController)
            : base(viewController)
        {
        }

        /// <summary>
        /// X, Y and Z have no backing field; each read reruns the geometry lookup, so the values
        /// follow changes to Position without any refresh.
        /// </summary>
        public override double X
        {
            get { return GetX(); }
        }

        public override double Y
        {
            get { return GetY(); }
        }
 
        public override double Z
        {
            get { return GetZ(); }
        }

        /// <summary>
        /// The four open-side flags depend only on the case: rear and left are open for Case2 to
        /// Case6, right only for Case2, Case3 and Case6, and front for no case.
        /// </summary>
        public bool RearOpen
        {
            get { return IsRearOpen(); }
        }

        public bool FrontOpen
        {
            get { return IsFrontOpen(); }
        }

        public bool LeftOpen
        {
            get { return IsLeftOpen(); }
        }

        public bool RightOpen
        {
            get { return IsRightOpen(); }
        }

        public double OpeningX
        {
            get { return GetOpeningX(); }
        }

        public double OpeningZ
        {
            get { return GetOpeningZ(); }
        }

        public OpeningType Opening
        {
            get { return GetOpeningType(); }
        }

        /// <summary>
        /// Lkx, Lky and BalconyZ are non-zero only for Case5; every other case returns 0.
        /// </summary>
        public double Lkx
        {
            get { return GetLkx(); }
        }

        public double Lky
        {
            get { return GetLky(); }
        }

        public double BalconyZ
        {
            get { return GetBalconyZ(); }
        }

        #region

        private double GetX()
        {
            
            double result = 0;


            switch (this.Position.Geometry.GeometryCase)
            {
                // Löcher am Front im Rechteck
                case "Case6":
                case "Case2":
                    // Case2 and Case6 both read the width from a Case2SlabGeometrie component
                    // through its metre indexer.
                    result = this.Position.Geometry.GetComponentObject<Case2SlabGeometrie>()[Linear.m];
                    break;

                // Löcher am Front im Rechteck
                case "Case3":
                    // Case3 adds one DEFAULTDEPTH on each side of the opening width, while Case4
                    // adds it on one side only. Example: an opening width of 2.5 m gives X = 4.9 m
                    // for Case3 and 3.7 m for Case4.
                    result = this.GetOpeningX() + DEFAULTDEPTH*2;
                    break;

                // Balkon  
                case "Case4":
                    result = this.GetOpeningX() + DEFAULTDEPTH;
                    break;

                // Balkon mit Rechteckloch im Front
                case "Case5":
                    Case5SlabGeometrie c5Geometry = this.Position.Geometry.GetComponentObject<Case5SlabGeometrie>();
                    // The cast makes this read the indexer as declared on Case2SlabGeometrie,
                    // which differs from c5Geometry[Linear.m] when Case5SlabGeometrie hides it
                    // with its own. X is the first value minus the second minus one element depth,
                    // for example 6.0 - 1.5 - 0.3 = 4.2 m.
                    result = ((Case2SlabGeometrie)c5Geometry)[Linear.m]
                        - c5Geometry[Linear.m]
                        - Graphic3DManager.GetHITElementDepth();
                    break;

                default:
                    result = 0;
                    break;
            }

            return result;
        }

        private double GetY()
        {
            double result = 0;

            hHitGeometry hit3D = this.Position.Geometry.GetComponentObject<hHitGeometry>();

            // A missing hHitGeometry component gives a height of 0 instead of failing.
            if (hit3D == null)
            {
                return 0;
            }

            result = hit3D.get_h(Linear.m);

            return result;
        }

        private double GetZ()
        {
            double result = 0;

            switch (Position.Geometry.GeometryCase)
            {

                // Löcher am Front im Rechteck
                case "Case6":
                case "Case2":
                    // Case2 and Case6 have a fixed depth of DEFAULTDEPTH.
                    result = DEFAULTDEPTH;
                    break;


                // Löcher im Front Rechteck
                case "Case3":
                case "Case4":
                    // Case3 and Case4 add DEFAULTDEPTH to the opening depth from GetOpeningZ.
                    result = this.GetOpeningZ() + DEFAULTDEPTH;
                    break;

                // Balkon mit Rechteckloch im Front
                case "Case5":
                    SellaVia.Common.IComponentDesc icd = this.Position.Geometry.GetComponent<Case5SlabGeometrie>();
                    // The Case5 depth is L minus Lky minus one element depth, from the same values
                    // GetBalconyZ and GetLky return. Example: L 4.0, Lky 1.2 and depth 0.3 give
                    // 2.5 m.
                    result = (icd as Case5SlabGeometrie).get_L(Linear.m)
                        - (icd as Case5SlabGeometrie).get_Lky(Linear.m)
                        - Graphic3DManager.GetHITElementDepth();
                    break;

                default:
                    result = 0;
                    break;
            }

            return result;
        }

        /// <summary>
        /// Every case, listed or not, returns false, so no slab case is reported as open at the
        /// front.
        /// </summary>
        private bool IsFrontOpen()
        {
            switch (Position.Geometry.GeometryCase)
            {
                // Eingabefälle 
                case "Case6":
                case "Case2":
                case "Case3":
                case "Case4":
                case "Case5":
                    return false;
                default:
                    return false;
            }
        }

        private bool IsRearOpen()
        {
            switch (Position.Geometry.GeometryCase)
            {
                case "Case6":
                case "Case2":
                case "Case3":                   
                case "Case4":
                case "Case5":
                    return true;
                default:
                    return false;
            }
        }

        private bool IsLeftOpen()
        {
            switch (Position.Geometry.GeometryCase)
            {
                case "Case6":
                case "Case2":
                case "Case3":

                case "Case4":
                case "Case5":
                    return true;
                default:
                    return false;
            }
        }

        /// <summary>
        /// Unlike rear and left, Case4 and Case5 keep the right side closed.
        /// </summary>
        private bool IsRightOpen()
        {
            switch (Position.Geometry.GeometryCase)
            {

                case "Case6":
                case "Case2":
                case "Case3":
                    return true;
                case "Case4":
                    return false;
                case "Case5":
                    return false;
                    
                default:
                    return false;

            }
        }


        /// <summary>
        /// The opening width is non-zero only for Case3 and Case4; the other names listed here
        /// return the same 0 as the default.
        /// </summary>
        private double GetOpeningX()
        {
            double result = 0;

            switch (this.Position.Geometry.GeometryCase)
            {
                // Löcher am rear im Rechteck
                case "Case6":
                case "Case2":
                case "Case1_1":
                case "Case1_2":
                case "Case1_3":
                case "Case5":
                    result = 0;
                    break;

 
                // Loch im Front Rechteck die Tiefe = DEFAULTDEPTH und die Breite = nx
                case "Case3":
                    // The Case3 opening width is the component's value through the
                    // Case2SlabGeometrie indexer plus one element depth on each side. Example: 2.0
                    // + 2 × 0.25 = 2.5 m.
                    result = ((Case2SlabGeometrie)this.Position.Geometry.GetComponentObject<Case3SlabGeometrie>())[Linear.m] + Graphic3DManager.GetHITElementDepth() * 2;
                    break;


                // Balkon die Tiefe = 2h+tk und die Breite Tk
                case "Case4":
                    // Case4 adds a single element depth to its own indexer value.
                    result = this.Position.Geometry.GetComponentObject<Case4SlabGeometrie>()[Linear.m] + Graphic3DManager.GetHITElementDepth();
                    break;
                   
                default:
                    result = 0;
                    break;

            }
            return result;
        }

        private double GetOpeningZ()
        {
            double result = 0;

            switch (this.Position.Geometry.GeometryCase)
            {
                // Löcher am rear im Rechteck
                case "Case6":
                case "Case2":
                case "Case1_1":
                case "Case1_2":
                case "Case1_3":
                case "Case5":
                    result = 0;
                    break;

                // Loch im Front Rechteck die Tiefe = DEFAULTDEPTH und die Breite = nx+ck
                case "Case3":
                    Case3SlabGeometrie c3Geometry = this.Position.Geometry.GetComponentObject<Case3SlabGeometrie>();
                    // The Case3 opening depth is L minus the indexer value plus one element depth.
                    // Example: 3.0 - 2.0 + 0.25 = 1.25 m, which makes Z = 2.45 m.
                    result = c3Geometry.get_L(Linear.m) - c3Geometry[Linear.m] + Graphic3DManager.GetHITElementDepth();
                    break;

                // Balkon die Tiefe = 2h+tk und die Breite Tk+05
                case "Case4":
                    // The Case4 opening depth is L plus one element depth, and GetZ then adds
                    // DEFAULTDEPTH.
                    result = this.Position.Geometry.GetComponentObject<Case4SlabGeometrie>().get_L(Linear.m) + Graphic3DManager.GetHITElementDepth();
                    break;

                default:
                    result = 0;
                    break;

            }

            return result;
        }

        /// <summary>
        /// Return | AnrissArt - OpenNone | OpenRectangle | OpenBalkony |
        /// </summary>
        /// <returns></returns>
        private OpeningType GetOpeningType()
        {
            // Only Case3 and Case4 have an opening type, the same two cases for which GetOpeningX
            // and GetOpeningZ can be non-zero.
            OpeningType result = OpeningType.NULL;

            switch (this.Position.Geometry.GeometryCase)
            {
                // Löcher am Front im Rechteck
                case "Case6":
                case "Case2":
                case "Case1_1":
                case "Case1_2":
                case "Case1_3":
                case "Case5":
                    result = OpeningType.NULL;
                    break;

                // Löcher im Front Rechteck Tiefe = DEFAULTDEPTH und Breite = nx
                case "Case3":
                    result = OpeningType.SM;
                    break;

                // Balkon die Tiefe = 2h+tk und die Breite Tk+05
                case "Case4":
                    result = OpeningType.SE;
                    break;


                default:
                    result = OpeningType.NULL;
                    break;
            }

            return result;
        }

        /// <summary>
        /// Länge des Aussparungen-Rahmen in der X-Richtung    ITEM.ITT_Lkx
        /// </summary>
        /// <returns></returns>
        private double GetLkx()
        {
            double result = 0;

            // The case string is checked before the component is fetched, so other cases never
            // look up a Case5SlabGeometrie.
            if(this.Position.Geometry.GeometryCase == "Case5")
            {
                SellaVia.Common.IComponentDesc icd = this.Position.Geometry.GetComponent<Case5SlabGeometrie>();

                result = (icd as Case5SlabGeometrie)[Linear.m];
            }
            return result;
        }

        /// <summary>
        /// Länge des Aussparungen-Rahmen in der Z-Richtung   ITEM.ITT_Ly
        /// </summary>
        /// <returns></returns>
        private double GetLky()
        {
            double result = 0;

            if (this.Position.Geometry.GeometryCase == "Case5")
            {
                SellaVia.Common.IComponentDesc icd = this.Position.Geometry.GetComponent<Case5SlabGeometrie>();

                // Lky is read in metres, the same value GetZ subtracts for Case5.
                result = (icd as Case5SlabGeometrie).get_Lky(Linear.m);
            }
            return result;
        }

        /// <summary>
        /// Tiefe des Balkons in der Z-Richtung
        /// </summary>
        /// <returns></returns>
        private double GetBalconyZ()
        {
            double result = 0;

            if (this.Position.Geometry.GeometryCase == "Case5")
            {
                SellaVia.Common.IComponentDesc icd = this.Position.Geometry.GetComponent<Case5SlabGeometrie>();

                // BalconyZ is the full L, which GetZ reduces by Lky and the element depth.
                result = (icd as Case5SlabGeometrie).get_L(Linear.m);
            }
            return result;
        }

        #endregion

    }
}
