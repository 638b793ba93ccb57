using SellaVia.Measurement;
using HIT.Contract;
using HIT.Project;
using System;
using System.Windows.Media.Media3D;

namespace HIT.Graphics3D
{
    /// <summary>
    /// Reads slab dimensions and bearing settings of the position for the 3D view. Lengths are
    /// converted into Unit, except WallDepth and HitElementDepth, which are returned as they are.
    /// </summary>
    internal sealed class VirtualGeometry
    {
        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="VirtualGeometry"/> class.
        /// </summary>
        public VirtualGeometry()
            : base()
        {

        }

        #endregion

        #region Properties

        /// <summary>
        /// Gets or sets the unit.
        /// </summary>
        /// <value>The unit.</value>
        public MeasurementUnit<Linear> Unit
        {
            get { return m_linearUnit; }
            set { m_linearUnit = value; }
        }
        /// <summary>
        /// Metres by default. Changing Unit rescales every length read through it, but not
        /// WallDepth or HitElementDepth.
        /// </summary>
        private MeasurementUnit<Linear> m_linearUnit = Linear.m;

        /// <summary>
        /// Gets or sets the position.
        /// </summary>
        /// <value>The position.</value>
        public HitPosition Position { get; set; }

        /// <summary>
        /// Gibt für das Verlegematerial an, ob die Auflagersituation auf beiden Seiten identisch ist.
        /// </summary>
        public Boolean IsConsistentBearing
        {
            get
            {
                // True only when the bearing piece is Standard. Only cases 2 to 6 have a bearing
                // component here. Any other case, including the 1.x cases, throws
                // InvalidOperationException.
                switch (Position.Geometry.GeometryCase)
                {
                    case "Case2":
                        // The bearing must hold the component type matching its geometry case.
                        return Position.Bearing.GetComponentObject<HitBearingCase2>().Piece.Equals(BearingPieceType.OnePiece);
                    case "Case3":
                        return Position.Bearing.GetComponentObject<HitBearingCase3>().Piece.Equals(BearingPieceType.OnePiece);
                    case "Case4":
                        return Position.Bearing.GetComponentObject<HitBearingCase4>().Piece.Equals(BearingPieceType.OnePiece);
                    case "Case5":
                        return Position.Bearing.GetComponentObject<HitBearingCase5>().Piece.Equals(BearingPieceType.OnePiece);
                    case "Case6":
                        return Position.Bearing.GetComponentObject<HitBearingCase6>().Piece.Equals(BearingPieceType.OnePiece);
                    default:
                        throw new InvalidOperationException("ungültiger Fall");
                }
            }
        }

        /// <summary>
        /// Gibt für das Verlegematerial den Typ des Höhenversatzes in X-Richtung auf beiden Seiten an.
        /// </summary>
        public HeightOffsetType ConsistentHeightOffsetXType
        {
            get
            {
                // The X offset exists for cases 2 to 6. Other cases throw.
                switch (Position.Geometry.GeometryCase)
                {
                    case "Case2":
                        return Position.Bearing.GetComponentObject<HitBearingCase2>().HeightOffsetParallelToX.OffsetType;
                    case "Case3":
                        return Position.Bearing.GetComponentObject<HitBearingCase3>().HeightOffsetParallelToX.OffsetType;
                    case "Case4":
                        return Position.Bearing.GetComponentObject<HitBearingCase4>().HeightOffsetParallelToX.OffsetType;
                    case "Case5":
                        return Position.Bearing.GetComponentObject<HitBearingCase5>().HeightOffsetParallelToX.OffsetType;
                    case "Case6":
                        return Position.Bearing.GetComponentObject<HitBearingCase6>().HeightOffsetParallelToX.OffsetType;
                    default:
                        throw new InvalidOperationException("ungültiger Fall");
                }
            }
        }

        /// <summary>
        /// Gibt für das Verlegematerial die Breite des Höhenversatzes in X-Richtung auf beiden Seiten an.
        /// </summary>
        public Double ConsistentHeightOffsetXWidth
        {
            get
            {
                // Width of the X offset, converted into Unit. Other cases throw.
                switch (Position.Geometry.GeometryCase)
                {
                    case "Case2":
                        return Position.Bearing.GetComponentObject<HitBearingCase2>().HeightOffsetParallelToX[Unit];
                    case "Case3":
                        return Position.Bearing.GetComponentObject<HitBearingCase3>().HeightOffsetParallelToX[Unit];
                    case "Case4":
                        return Position.Bearing.GetComponentObject<HitBearingCase4>().HeightOffsetParallelToX[Unit];
                    case "Case5":
                        return Position.Bearing.GetComponentObject<HitBearingCase5>().HeightOffsetParallelToX[Unit];
                    case "Case6":
                        return Position.Bearing.GetComponentObject<HitBearingCase6>().HeightOffsetParallelToX[Unit];
                    default:
                        throw new InvalidOperationException("ungültiger Fall");
                }
            }
        }

        /// <summary>
        /// Gibt für das Verlegematerial den Typ des Höhenversatzes in Y-Richtung auf beiden Seiten an.
        /// </summary>
        public HeightOffsetType ConsistentHeightOffsetYType
        {
            get
            {
                // Only cases 3, 4 and 5 have a Y direction. Cases 2 and 6 throw here as well, so
                // callers must check the case first.
                switch (Position.Geometry.GeometryCase)
                {
                    case "Case3":
                        return Position.Bearing.GetComponentObject<HitBearingCase3>().HeightOffsetParallelToY.OffsetType;
                    case "Case4":
                        return Position.Bearing.GetComponentObject<HitBearingCase4>().HeightOffsetParallelToY.OffsetType;
                    case "Case5":
                        return Position.Bearing.GetComponentObject<HitBearingCase5>().HeightOffsetParallelToY.OffsetType;
                    default:
                        throw new InvalidOperationException("ungültiger Fall");
                }
            }
        }

        /// <summary>
        /// Gibt für das Verlegematerial die Breite des Höhenversatzes in Y-Richtung auf beiden Seiten an.
        /// </summary>
        public Double ConsistentHeightOffsetYWidth
        {
            get
            {
                // Same case set as ConsistentHeightOffsetYType. The width is converted into Unit.
                switch (Position.Geometry.GeometryCase)
                {
                    case "Case3":
                        return Position.Bearing.GetComponentObject<HitBearingCase3>().HeightOffsetParallelToY[Unit];
                    case "Case4":
                        return Position.Bearing.GetComponentObject<HitBearingCase4>().HeightOffsetParallelToY[Unit];
                    case "Case5":
                        return Position.Bearing.GetComponentObject<HitBearingCase5>().HeightOffsetParallelToY[Unit];
                    default:
                        throw new InvalidOperationException("ungültiger Fall");
                }
            }
        }

        /// <summary>
        /// Gibt die Kompenentenliste der Auflagergestaltung an X-Richtung (parallel zur Längsrichtung des Verlegematerials)
        /// zurück.
        /// </summary>
        public BearingPartList BearingPartsX
        {
            get
            {
                // Cases 2 to 6 have X bearing parts. Anything else throws.
                switch (Position.Geometry.GeometryCase)
                {
                    case "Case2":
                        return Position.Bearing.GetComponentObject<HitBearingCase2>().XBearingParts;
                    case "Case3":
                        return Position.Bearing.GetComponentObject<HitBearingCase3>().XBearingParts;
                    case "Case4":
                        return Position.Bearing.GetComponentObject<HitBearingCase4>().XBearingParts;
                    case "Case5":
                        return Position.Bearing.GetComponentObject<HitBearingCase5>().XBearingParts;
                    case "Case6":
                        return Position.Bearing.GetComponentObject<HitBearingCase6>().XBearingParts;
                    default:
                        throw new InvalidOperationException("ungültiger Fall");
                }
            }
        }

        /// <summary>
        /// Gibt die Kompenentenliste der Auflagergestaltung an Y-Richtung (quer zur Längsrichtung des Verlegematerials)
        /// zurück.
        /// </summary>
        public BearingPartList BearingPartsY
        {
            get
            {
                // Y bearing parts exist only for cases 3, 4 and 5. Cases 2 and 6 throw.
                switch (Position.Geometry.GeometryCase)
                {
                    case "Case3":
                        return Position.Bearing.GetComponentObject<HitBearingCase3>().YBearingParts;
                    case "Case4":
                        return Position.Bearing.GetComponentObject<HitBearingCase4>().YBearingParts;
                    case "Case5":
                        return Position.Bearing.GetComponentObject<HitBearingCase5>().YBearingParts;
                    default:
                        throw new InvalidOperationException("ungültiger Fall");
                }
            }
        }

        /// <summary>
        /// Gets the height of the slab.
        /// </summary>
        /// <value>The height of the slab.</value>
        public Double SlabHeight
        {
            get
            {
                // A missing height component gives 0 instead of an exception.
                var heightOffsetGeometry = Position.Geometry.GetComponentObject<hHitGeometry>();
                if (heightOffsetGeometry == null)
                    return 0;
                return heightOffsetGeometry.get_h(Unit);
            }
        }

        /// <summary>
        /// Gets the width of the slab.
        /// </summary>
        /// <value>The width of the slab.</value>
        public Double SlabWidth
        {
            // Always reads Case2SlabGeometrie, whatever the case, so the geometry must hold that
            // component.
            get { return Position.Geometry.GetComponentObject<Case2SlabGeometrie>()[Unit]; }
        }

        /// <summary>
        /// Gets the depth of the slab.
        /// </summary>
        /// <value>The depth of the slab.</value>
        public Double SlabDepth
        {
            // Also reads Case2SlabGeometrie, with the same requirement as SlabWidth.
            get { return Position.Geometry.GetComponentObject<Case2SlabGeometrie>().get_L(Unit); }
        }

        public Double SlabLk_Case3
        {
            // Valid only when the geometry holds a Case3SlabGeometrie component.
            get { return Position.Geometry.GetComponentObject<Case3SlabGeometrie>()[Unit]; }
        }

        public Double SlabLkx_Case5
        {
            // Valid only when the geometry holds a Case5SlabGeometrie component.
            get { return Position.Geometry.GetComponentObject<Case5SlabGeometrie>()[Unit]; }
        }

        public Double SlabLky_Case5
        {
            // Valid only when the geometry holds a Case5SlabGeometrie component.
            get { return Position.Geometry.GetComponentObject<Case5SlabGeometrie>().get_Lky(Unit); }
        }

        /// <summary>
        /// Gets the depth of the wall.
        /// </summary>
        /// <value>The depth of the wall.</value>
        public Double WallDepth
        {
            // This constant is not converted through Unit. It matches the other lengths only while
            // Unit is metres.
            get { return 1.2; }
        }

        /// <summary>
        /// Gibt die offset - Höhe der oberen Wandstirnseite an.
        /// </summary>
        public Double WallHeightOffset
        {
            // Slab height plus the fixed offset. For example, 0.2 m plus 100 mm gives 0.3 m when
            // Unit is metres.
            get { return SlabHeight + HeightOffset; }
        }

        /// <summary>
        /// Gibt die Öffset - Höhe des Estrichs der oberen Wandstirnseite an.
        /// </summary>
        public Double HeightOffset
        {
            // The fixed 100 mm is converted into Unit, which gives 0.1 in metres.
            get { return m_heightOffset.get_Value(Unit); }

        }
        readonly Linear m_heightOffset = Linear.Create(100d, Linear.mm);

        public Double HitElementDepth
        {
            // Taken directly from the manager and not converted through Unit.
            get { return Graphic3DManager.GetHITElementDepth(); }
        }

        #endregion

    }
}
