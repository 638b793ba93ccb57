/*
 * Builds the list of BoxTriangulator boxes that model the wall bearings around a slab position for
 * the 3D view. A HitPosition is wrapped in a VirtualGeometry, and its GeometryCase string picks
 * one of four private builders. Each builder returns a new list of axis-aligned boxes, each given
 * by a centre point and a size and tagged with ClosedSides and sometimes EdgeSides flags. Every
 * builder first splits on IsConsistentBearing: a consistent bearing uses one offset type and width
 * per direction, otherwise the BearingPartsX and BearingPartsY lists are scanned for Top and
 * Bottom offsets. Only the parameterless overload reads the stored view controller; the builders
 * work on their VirtualGeometry argument alone.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using FentaVan.Extensions;
using SellaVia.Common;
using HIT.Project;
using Petzold.Media3D;
using System.Windows.Media.Media3D;
using HIT.Contract;

// ReSharper disable AssignNullToNotNullAttribute

namespace HIT.Graphics3D
{
    /// <summary>
    /// A factory for wall triangulators based on <see cref="VirtualGeometry"/>'s.
    /// </summary>
    /// <see cref="PX_Abstempeln_v5.pdf"/> for graphical representation of the cases.
    internal sealed class WallTriangulatorFactory
    {
        /// <summary>
        /// The view controller for the graphics factory
        /// </summary>
        private readonly IViewController m_viewController;

        /// <summary>
        /// A helper object with monstrous functionality (read: rubbish).
        /// shouldn't be used to keep this factory clean.
        /// </summary>
        [Obsolete("Hilfsklasse sollte ersetzt werden")]
        private readonly VirtualSlab m_helper;

        /// <summary>
        /// Erzeugt eine neue Instanz auf Basis des aktuellen <see cref="HitPosition"/> innerhalb
        /// des angegebenen <paramref name="viewController"/>.
        /// </summary>
        /// <param name="viewController">The view controller.</param>
        public WallTriangulatorFactory(IViewController viewController)
        {
            // The view controller is kept so that the parameterless GetTriangulators reads its
            // Model at each call rather than once here. A model replaced between calls is
            // therefore picked up by the next call.
            m_viewController = viewController.ThrowIfNull(nameof(viewController));
            m_helper         = new VirtualSlab(viewController); // this line is actual rubbish!
        }

        /// <summary>
        /// A method with actually mysterious functionality?
        /// Why would we need to calculate the triangulators but they can't actually be created from a <see cref="VirtualGeometry"/> instance,
        /// need to create me one out of the view controller? Turns out to be: Untestable!
        /// </summary>
        /// <returns></returns>
        public IEnumerable<BoxTriangulator> GetTriangulators()
        {
            // Model is cast directly, so a model that is not a HitPosition throws
            // InvalidCastException. A null model passes the cast and reaches the position
            // overload, which does not check for null.
            return GetTriangulators((HitPosition)m_viewController.Model);
        }

        /// <summary>
        /// Gets the triangulators based on the specified <paramref name="position" />.
        /// </summary>
        /// <param name="position">The position.</param>
        /// <returns></returns>
        public IEnumerable<BoxTriangulator> GetTriangulators(HitPosition position)
        {
            // The VirtualGeometry is created before the case is known and is handed to whichever
            // builder is chosen. Every size, offset, flag and part list the builders read comes
            // from it, and Position is its only input set here.
            var geometry = new VirtualGeometry{Position = position};
            // GeometryCase is matched as an exact, case-sensitive string. Case2 and Case6 share
            // one builder. Any other value, including null, falls to default and yields null
            // rather than an empty sequence, so callers must test the result for null before
            // enumerating it.
            switch (position.Geometry.GeometryCase)
            {
                case "Case2":
                case "Case6":
                    return GetTriangulatorsCase2(geometry);
                case "Case3":
                    return GetTriangulatorsCase3(geometry);
                case "Case4":
                    return GetTriangulatorsCase4(geometry);
                case "Case5":
                    return GetTriangulatorsCase5(geometry);
                default:
                    return null;
            }
        }

        /// <summary>
        /// Gets the triangulators based on the specified <paramref name="geometry" /> for case 2 or 6.
        /// </summary>
        /// <param name="geometry">The geometry.</param>
        /// <returns></returns>
        private IEnumerable<BoxTriangulator> GetTriangulatorsCase2(VirtualGeometry geometry)
        {
            // Builds a single wall lying along X behind the slab, centred at x = 0 with the full
            // SlabWidth. Its centre z is always -HitElementDepth/2 - depth/2, so its front face
            // sits on z = -HitElementDepth/2 and it extends backwards by its own depth. The list
            // holds at most one box, and a consistent X type that matches none of the three cases
            // leaves it empty.
            var bearings = new List<BoxTriangulator>();

            // see PX_Abstempeln_v5.pdf for graphical representation of the cases
            if (geometry.IsConsistentBearing)
            {
                // For a consistent bearing this builder reads only the X type and X width; the Y
                // values are ignored here.
                switch (geometry.ConsistentHeightOffsetXType)
                {
                    case HeightOffsetType.Center:
                        // solid wall
                        var size = new Vector3D(geometry.SlabWidth, geometry.SlabHeight, geometry.WallDepth);
                        // The Center wall spans the full SlabHeight at y = 0 and takes WallDepth
                        // as its depth, not the consistent X width. Example: HitElementDepth 20
                        // and WallDepth 24 put the centre at z = -10 - 12 = -22, so the box spans
                        // z from -10 to -34.
                        var wall = new BoxTriangulator(
                            new Point3D(0, 0, -geometry.HitElementDepth / 2 - size.Z / 2),
                            size);
                        // The Center wall flags Top, Front and Bottom and leaves Rear unflagged.
                        // The two offset walls below flag Rear instead.
                        wall.ClosedSides = EBoxSide.Top | EBoxSide.Front | EBoxSide.Bottom;
                        bearings.Add(wall);
                        break;
                    case HeightOffsetType.Top:
                        // For Top, the height becomes WallHeightOffset and the depth becomes the
                        // consistent X width. The centre y = height/2 - SlabHeight/2 puts the
                        // wall's bottom face on the slab's bottom face, so the wall rises above
                        // the slab. Example: SlabHeight 20 and WallHeightOffset 30 give y = 15 -
                        // 10 = 5, spanning -10 to 20.
                        var size2 = new Vector3D(geometry.SlabWidth, geometry.WallHeightOffset, geometry.ConsistentHeightOffsetXWidth);
                        var wallUp = new BoxTriangulator(
                            new Point3D(0, size2.Y / 2 - geometry.SlabHeight / 2, -geometry.HitElementDepth / 2 - size2.Z / 2),
                            size2);
                        // The Top wall flags Front, Rear and Bottom, but not Top.
                        wallUp.ClosedSides = EBoxSide.Front | EBoxSide.Rear | EBoxSide.Bottom;
                        bearings.Add(wallUp);
                        break;
                    case HeightOffsetType.Bottom:
                        // Bottom mirrors Top. Here y = SlabHeight/2 - height/2 keeps the wall's
                        // top face on the slab top, so the wall hangs below the slab. With the
                        // same numbers, y = 10 - 15 = -5, spanning -20 to 10.
                        var size3 = new Vector3D(geometry.SlabWidth, geometry.WallHeightOffset, geometry.ConsistentHeightOffsetXWidth);
                        var wallDown = new BoxTriangulator(
                            new Point3D(0, geometry.SlabHeight / 2 - size3.Y / 2, -geometry.HitElementDepth / 2 - size3.Z / 2),
                            size3);
                        // These flags mirror the Top wall, with Top in place of Bottom.
                        wallDown.ClosedSides = EBoxSide.Front | EBoxSide.Rear | EBoxSide.Top;
                        bearings.Add(wallDown);
                        break;
                }
            }
            else
            {
                // Without a consistent bearing, the X parts are scanned. Only two facts are kept:
                // whether any part is Top and whether any part is Bottom, so several parts of one
                // type count once.
                var top = geometry.BearingPartsX.Any(p => p.HeightOffsetType == HeightOffsetType.Top);
                var bottom = geometry.BearingPartsX.Any(p => p.HeightOffsetType == HeightOffsetType.Bottom);

                // The single | on two bools evaluates both operands and acts as a logical or. The
                // same holds for the single & used below.
                if (top | bottom)
                {
                    // The wall depth is the largest offset width over all non-Center parts, each
                    // converted with geometry.Unit. Max throws on an empty sequence, but this line
                    // only runs when at least one Top or Bottom part exists. Example: Top parts of
                    // widths 18 and 24 give depth 24.
                    var depth = geometry.BearingPartsX.Where(p => p.HeightOffsetType != HeightOffsetType.Center).Max(p => p.get_HeightOffsetWidth(geometry.Unit));
                    // The three nullables are all set in whichever branch below matches. The
                    // enclosing top | bottom test ensures that one branch always matches.
                    Vector3D? sizeupdown = null;
                    Point3D? centerupdown = null;
                    EBoxSide? sidesupdown = null;

                    if (top && !bottom)
                    {
                        // Top only: same height and placement as the consistent Top wall, but
                        // using the measured depth instead of the consistent width.
                        sizeupdown = new Vector3D(geometry.SlabWidth, geometry.WallHeightOffset, depth);
                        centerupdown = new Point3D(0,
                           sizeupdown.Value.Y / 2 - geometry.SlabHeight / 2,
                           -geometry.HitElementDepth / 2 - sizeupdown.Value.Z / 2);
                        sidesupdown = EBoxSide.Front | EBoxSide.Rear | EBoxSide.Bottom;
                    }
                    else if (!top & bottom)
                    {
                        // Bottom only: mirrors the Top-only wall, keeping the top face flush with
                        // the slab top.
                        sizeupdown = new Vector3D(geometry.SlabWidth, geometry.WallHeightOffset, depth);
                        centerupdown = new Point3D(0,
                            geometry.SlabHeight / 2 - sizeupdown.Value.Y / 2,
                            -geometry.HitElementDepth / 2 - sizeupdown.Value.Z / 2);
                        sidesupdown = EBoxSide.Front | EBoxSide.Rear | EBoxSide.Top;
                    }
                    else if (top & bottom)
                    {
                        // With both offsets, the height grows by HeightOffset above and below the
                        // slab. Example: SlabHeight 20 and HeightOffset 5 give 30.
                        sizeupdown = new Vector3D(
                            geometry.SlabWidth,
                            geometry.SlabHeight + 2 * geometry.HeightOffset,
                            depth);
                        // The + HeightOffset term brings the centre back to y = 0. With the
                        // numbers above, 10 - 15 + 5 = 0, so the wall spans -15 to 15 with the
                        // slab in its middle, and neither Top nor Bottom is flagged.
                        centerupdown = new Point3D(0,
                            geometry.SlabHeight / 2 - sizeupdown.Value.Y / 2 + geometry.HeightOffset,
                            -geometry.HitElementDepth / 2 - sizeupdown.Value.Z / 2);
                        sidesupdown = EBoxSide.Front | EBoxSide.Rear;
                    }

                    // This Add overload takes nullable size, centre and sides rather than a
                    // BoxTriangulator. It takes size before centre, the reverse of the
                    // BoxTriangulator constructor's order.
                    bearings.Add(sizeupdown, centerupdown, sidesupdown);
                }
                else
                {
                    // When every part is Center, the wall is built exactly like the consistent
                    // Center wall: full SlabHeight, WallDepth deep, with Top, Front and Bottom
                    // flagged.
                    var solidWall = new Vector3D(geometry.SlabWidth, geometry.SlabHeight, geometry.WallDepth);
                    var wallSolid = new BoxTriangulator(
                        new Point3D(0, 0, -geometry.HitElementDepth / 2 - solidWall.Z / 2),
                        solidWall);
                    wallSolid.ClosedSides = EBoxSide.Top | EBoxSide.Front | EBoxSide.Bottom;
                    bearings.Add(wallSolid);
                }
            }

            // The result holds one box at most; the inconsistent path always adds exactly one.
            return bearings;
        }

        /// <summary>
        /// Gets the triangulators based on the specified <paramref name="geometry" /> for case 3.
        /// </summary>
        /// <param name="geometry">The geometry.</param>
        /// <returns></returns>
        private IEnumerable<BoxTriangulator> GetTriangulatorsCase3(VirtualGeometry geometry)
        {
            // Builds three walls: one along X behind the slab, and one along Z on each side that
            // starts at the element's front face. On each side, three fixed full-height boxes fill
            // the corner between the slab end and the side wall. Then one box per wall follows,
            // whose height depends on the offsets. Both paths make nine Add calls, three of them
            // through the nullable Add overload.
            var bearings = new List<BoxTriangulator>();

            // These four nullable locals are reused for every box in this method. The direct
            // BoxTriangulator constructions read .Value; only the nullable Add overload receives
            // them as they are.
            Vector3D? tbSize = null;
            Point3D? tbCenter = null;
            EBoxSide? tbSides = null;
            EBoxSide? tbEdges = null;

            // see PX_Abstempeln_v5.pdf for graphical representation of the cases
            if (geometry.IsConsistentBearing)
            {                
                // A Center type uses WallDepth as the wall thickness; any other type uses the
                // consistent offset width. bearingwidth_X sets the X wall's extent in Z, and
                // bearingwidth_Y sets the side walls' extent in X.
                var bearingwidth_X = geometry.ConsistentHeightOffsetXType == HeightOffsetType.Center ? geometry.WallDepth : geometry.ConsistentHeightOffsetXWidth; // siehe Code-Zuweisungnach "if (top | bottom)"
                var bearingwidth_Y = geometry.ConsistentHeightOffsetYType == HeightOffsetType.Center ? geometry.WallDepth : geometry.ConsistentHeightOffsetYWidth;

                // The first filler sits left of the slab, directly behind the element. It is
                // HitElementDepth wide, centred at x = -SlabWidth/2 - HitElementDepth/2, and has
                // the X wall's z placement. Example: SlabWidth 100 and HitElementDepth 20 give x =
                // -60, spanning -70 to -50.
                tbSize = new Vector3D(geometry.HitElementDepth, geometry.SlabHeight, bearingwidth_X);
                tbCenter = new Point3D(-geometry.SlabWidth / 2 - tbSize.Value.X / 2, 0,
                    -geometry.HitElementDepth / 2 - tbSize.Value.Z / 2);
                tbSides = EBoxSide.Top | EBoxSide.Front | EBoxSide.Rear | EBoxSide.Bottom;
                tbEdges = EBoxSide.None;
                bearings.Add(new BoxTriangulator(tbCenter.Value, tbSize.Value)
                {
                    ClosedSides = tbSides.Value,
                    EdgeSides = tbEdges.Value
                });

                // This filler covers the element's own depth. Its centre z is HitElementDepth/2 -
                // HitElementDepth/2 = 0. Its x starts one HitElementDepth further out than the
                // slab end, in line with the left side wall, so it flags Left and Right besides
                // Top and Bottom.
                tbSize = new Vector3D(bearingwidth_Y, geometry.SlabHeight, geometry.HitElementDepth);
                tbCenter = new Point3D(-geometry.SlabWidth / 2 - geometry.HitElementDepth - tbSize.Value.X / 2, 0,
                    geometry.HitElementDepth / 2 - tbSize.Value.Z / 2);
                tbSides = EBoxSide.Left | EBoxSide.Right | EBoxSide.Top | EBoxSide.Bottom;
                tbEdges = EBoxSide.None;
                bearings.Add(new BoxTriangulator(tbCenter.Value, tbSize.Value)
                {
                    ClosedSides = tbSides.Value,
                    EdgeSides = tbEdges.Value
                });

                // The corner box joins the left side wall to the X wall. It is bearingwidth_Y wide
                // and bearingwidth_X deep, at the side wall's x and the X wall's z. It closes only
                // Top and Bottom and marks Rear and Right as edges.
                tbSize = new Vector3D(bearingwidth_Y, geometry.SlabHeight, bearingwidth_X);
                tbCenter = new Point3D(-geometry.SlabWidth / 2 - geometry.HitElementDepth - tbSize.Value.X / 2, 0,
                    -geometry.HitElementDepth / 2 - tbSize.Value.Z / 2);
                tbSides = EBoxSide.Top | EBoxSide.Bottom;
                tbEdges = EBoxSide.Rear | EBoxSide.Right;
                bearings.Add(new BoxTriangulator(tbCenter.Value, tbSize.Value)
                {
                    ClosedSides = tbSides.Value,
                    EdgeSides = tbEdges.Value
                });

                // The next three boxes mirror the first three on the +X side. Each x sign flips,
                // and the corner box marks Left instead of Right as an edge.
                tbSize = new Vector3D(geometry.HitElementDepth, geometry.SlabHeight, bearingwidth_X);
                tbCenter = new Point3D(geometry.SlabWidth / 2 + tbSize.Value.X / 2, 0,
                    -geometry.HitElementDepth / 2 - tbSize.Value.Z / 2);
                tbSides = EBoxSide.Top | EBoxSide.Front | EBoxSide.Rear | EBoxSide.Bottom;
                tbEdges = EBoxSide.None;
                bearings.Add(new BoxTriangulator(tbCenter.Value, tbSize.Value)
                {
                    ClosedSides = tbSides.Value,
                    EdgeSides = tbEdges.Value
                });

                tbSize = new Vector3D(bearingwidth_Y, geometry.SlabHeight, geometry.HitElementDepth);
                tbCenter = new Point3D(geometry.SlabWidth / 2 + geometry.HitElementDepth + tbSize.Value.X / 2, 0,
                    geometry.HitElementDepth / 2 - tbSize.Value.Z / 2);
                tbSides = EBoxSide.Left | EBoxSide.Right | EBoxSide.Top | EBoxSide.Bottom;
                tbEdges = EBoxSide.None;
                bearings.Add(new BoxTriangulator(tbCenter.Value, tbSize.Value)
                {
                    ClosedSides = tbSides.Value,
                    EdgeSides = tbEdges.Value
                });

                tbSize = new Vector3D(bearingwidth_Y, geometry.SlabHeight, bearingwidth_X);
                tbCenter = new Point3D(geometry.SlabWidth / 2 + geometry.HitElementDepth + tbSize.Value.X / 2, 0,
                    -geometry.HitElementDepth / 2 - tbSize.Value.Z / 2);
                tbSides = EBoxSide.Top | EBoxSide.Bottom;
                tbEdges = EBoxSide.Rear | EBoxSide.Left;
                bearings.Add(new BoxTriangulator(tbCenter.Value, tbSize.Value)
                {
                    ClosedSides = tbSides.Value,
                    EdgeSides = tbEdges.Value
                });

                // Resetting to null before each switch matters. The Top and Bottom cases never
                // assign tbEdges, so without the reset the previous corner box's Rear|Left edges
                // would pass into Add. A type matching no case would also re-add the previous
                // box's size and centre.
                tbSize = default(Vector3D?);
                tbCenter = default(Point3D?);
                tbSides = default(EBoxSide?);
                tbEdges = default(EBoxSide?);
                switch (geometry.ConsistentHeightOffsetXType)
                {
                    case HeightOffsetType.Center:
                        // A Center X wall has full height and the consistent thickness. It flags
                        // Top, Front and Bottom and marks Rear as an edge, like the case-2 Center
                        // wall.
                        tbSize = new Vector3D(geometry.SlabWidth, geometry.SlabHeight, bearingwidth_X);
                        tbCenter = new Point3D(0, 0,
                            -geometry.HitElementDepth / 2 - tbSize.Value.Z / 2);
                        tbSides = EBoxSide.Top | EBoxSide.Front | EBoxSide.Bottom;
                        tbEdges = EBoxSide.Rear;
                        break;
                    case HeightOffsetType.Top:
                        // For Top, this builder keeps the height at WallHeightOffset and moves the
                        // centre up by HeightOffset/2 from the slab centre. Every face except Top
                        // is flagged, and no edge is set.
                        tbSize = new Vector3D(geometry.SlabWidth, geometry.WallHeightOffset, bearingwidth_X);
                        tbCenter = new Point3D(0, geometry.HeightOffset / 2,
                            -geometry.HitElementDepth / 2 - tbSize.Value.Z / 2);
                        tbSides = EBoxSide.Right | EBoxSide.Left | EBoxSide.Front | EBoxSide.Rear | EBoxSide.Bottom;
                        break;
                    case HeightOffsetType.Bottom:
                        tbSize = new Vector3D(geometry.SlabWidth, geometry.WallHeightOffset, bearingwidth_X);
                        // For Bottom, the centre moves down by HeightOffset/2 and every face
                        // except Bottom is flagged.
                        tbCenter = new Point3D(0, -geometry.HeightOffset / 2,
                            -geometry.HitElementDepth / 2 - tbSize.Value.Z / 2);
                        tbSides = EBoxSide.Right | EBoxSide.Left | EBoxSide.Front | EBoxSide.Rear | EBoxSide.Top;
                        break;
                }
                // When the X type matched no case, all four values reaching this Add are null.
                bearings.Add(tbSize, tbCenter, tbSides, tbEdges);

                tbSize = default(Vector3D?);
                tbCenter = default(Point3D?);
                tbSides = default(EBoxSide?);
                tbEdges = default(EBoxSide?);
                switch (geometry.ConsistentHeightOffsetYType)
                {
                    case HeightOffsetType.Center:
                        // The left side wall is SlabDepth long in Z and starts at the element's
                        // front face, with centre z = HitElementDepth/2 + SlabDepth/2. Example:
                        // HitElementDepth 20 and SlabDepth 200 give z = 110, spanning 10 to 210.
                        // Its x matches the left fillers, one HitElementDepth beyond the slab end.
                        tbSize = new Vector3D(bearingwidth_Y, geometry.SlabHeight, geometry.SlabDepth);
                        tbCenter = new Point3D(-geometry.SlabWidth / 2 - geometry.HitElementDepth - tbSize.Value.X / 2, 0,
                            geometry.HitElementDepth / 2 + tbSize.Value.Z / 2);
                        // The Center side wall flags Left, Top and Bottom and marks Left as an
                        // edge; its Right face, toward the slab, stays unflagged.
                        tbSides = EBoxSide.Left | EBoxSide.Top | EBoxSide.Bottom;
                        tbEdges = EBoxSide.Left;
                        break;
                    case HeightOffsetType.Top:
                        // Top and Bottom side walls follow the X wall's pattern: height
                        // WallHeightOffset, centre shifted by ±HeightOffset/2, five faces flagged
                        // and no edge.
                        tbSize = new Vector3D(bearingwidth_Y, geometry.WallHeightOffset, geometry.SlabDepth);
                        tbCenter = new Point3D(-geometry.SlabWidth / 2 - geometry.HitElementDepth - tbSize.Value.X / 2, geometry.HeightOffset / 2,
                            geometry.HitElementDepth / 2 + tbSize.Value.Z / 2);
                        tbSides = EBoxSide.Right | EBoxSide.Left | EBoxSide.Front | EBoxSide.Rear | EBoxSide.Bottom;
                        break;
                    case HeightOffsetType.Bottom:
                        tbSize = new Vector3D(bearingwidth_Y, geometry.WallHeightOffset, geometry.SlabDepth);
                        tbCenter = new Point3D(-geometry.SlabWidth / 2 - geometry.HitElementDepth - tbSize.Value.X / 2, -geometry.HeightOffset / 2,
                            geometry.HitElementDepth / 2 + tbSize.Value.Z / 2);
                        tbSides = EBoxSide.Right | EBoxSide.Left | EBoxSide.Front | EBoxSide.Rear | EBoxSide.Top;
                        break;
                }
                bearings.Add(tbSize, tbCenter, tbSides, tbEdges);

                tbSize = default(Vector3D?);
                tbCenter = default(Point3D?);
                tbSides = default(EBoxSide?);
                tbEdges = default(EBoxSide?);
                // This switch repeats the previous one for the right side wall. The x signs flip,
                // and the Center wall flags and marks Right instead of Left.
                switch (geometry.ConsistentHeightOffsetYType)
                {
                    case HeightOffsetType.Center:
                        tbSize = new Vector3D(bearingwidth_Y, geometry.SlabHeight, geometry.SlabDepth);
                        tbCenter = new Point3D(geometry.SlabWidth / 2 + geometry.HitElementDepth + tbSize.Value.X / 2, 0,
                            geometry.HitElementDepth / 2 + tbSize.Value.Z / 2);
                        tbSides = EBoxSide.Right | EBoxSide.Top | EBoxSide.Bottom;
                        tbEdges = EBoxSide.Right;
                        break;
                    case HeightOffsetType.Top:
                        tbSize = new Vector3D(bearingwidth_Y, geometry.WallHeightOffset, geometry.SlabDepth);
                        tbCenter = new Point3D(geometry.SlabWidth / 2 + geometry.HitElementDepth + tbSize.Value.X / 2, geometry.HeightOffset / 2,
                            geometry.HitElementDepth / 2 + tbSize.Value.Z / 2);
                        tbSides = EBoxSide.Right | EBoxSide.Left | EBoxSide.Front | EBoxSide.Rear | EBoxSide.Bottom;
                        break;
                    case HeightOffsetType.Bottom:
                        tbSize = new Vector3D(bearingwidth_Y, geometry.WallHeightOffset, geometry.SlabDepth);
                        tbCenter = new Point3D(geometry.SlabWidth / 2 + geometry.HitElementDepth + tbSize.Value.X / 2, -geometry.HeightOffset / 2,
                            geometry.HitElementDepth / 2 + tbSize.Value.Z / 2);
                        tbSides = EBoxSide.Right | EBoxSide.Left | EBoxSide.Front | EBoxSide.Rear | EBoxSide.Top;
                        break;
                }
                bearings.Add(tbSize, tbCenter, tbSides, tbEdges);
            }
            else // !geometry.IsConsistentBearing
            {
                // The four flags record whether any part in each direction has a Top or Bottom
                // offset. Center parts affect nothing except the fallback thickness.
                var xTopBearing = geometry.BearingPartsX.Any(p => p.HeightOffsetType == HeightOffsetType.Top);
                var xBottomBearing = geometry.BearingPartsX.Any(p => p.HeightOffsetType == HeightOffsetType.Bottom);
                var yTopBearing = geometry.BearingPartsY.Any(p => p.HeightOffsetType == HeightOffsetType.Top);
                var yBottomBearing = geometry.BearingPartsY.Any(p => p.HeightOffsetType == HeightOffsetType.Bottom);

                // Each direction's thickness is its widest non-Center offset width in
                // geometry.Unit, or WallDepth when it has only Center parts. The condition keeps
                // Max from seeing an empty sequence. Example: X parts Center, Top 18 and Bottom 22
                // give bearingXDepth 22.
                var bearingXDepth = xTopBearing | xBottomBearing ? geometry.BearingPartsX.Where(p => p.HeightOffsetType != HeightOffsetType.Center).Max(p => p.get_HeightOffsetWidth(geometry.Unit)) : geometry.WallDepth;
                var bearingYDepth = yTopBearing | yBottomBearing ? geometry.BearingPartsY.Where(p => p.HeightOffsetType != HeightOffsetType.Center).Max(p => p.get_HeightOffsetWidth(geometry.Unit)) : geometry.WallDepth;

                // bearings not covered here:
                tbSize = new Vector3D(geometry.HitElementDepth, geometry.SlabHeight, bearingXDepth);
                // The six fillers are the same as in the consistent path, with bearingXDepth and
                // bearingYDepth in place of the two consistent widths.
                tbCenter = new Point3D(-geometry.SlabWidth / 2 - tbSize.Value.X / 2, 0,
                    -geometry.HitElementDepth / 2 - tbSize.Value.Z / 2);
                bearings.Add(new BoxTriangulator(tbCenter.Value, tbSize.Value)
                {
                    ClosedSides = EBoxSide.Top | EBoxSide.Front | EBoxSide.Rear | EBoxSide.Bottom,
                    EdgeSides = EBoxSide.None
                });

                tbSize = new Vector3D(bearingYDepth, geometry.SlabHeight, geometry.HitElementDepth);
                tbCenter = new Point3D(-geometry.SlabWidth / 2 - geometry.HitElementDepth - tbSize.Value.X / 2, 0,
                    geometry.HitElementDepth / 2 - tbSize.Value.Z / 2);
                bearings.Add(new BoxTriangulator(tbCenter.Value, tbSize.Value)
                {
                    ClosedSides = EBoxSide.Left | EBoxSide.Right | EBoxSide.Top | EBoxSide.Bottom,
                    EdgeSides = EBoxSide.None
                });

                tbSize = new Vector3D(bearingYDepth, geometry.SlabHeight, bearingXDepth);
                tbCenter = new Point3D(-geometry.SlabWidth / 2 - geometry.HitElementDepth - tbSize.Value.X / 2, 0,
                    -geometry.HitElementDepth / 2 - tbSize.Value.Z / 2);
                bearings.Add(new BoxTriangulator(tbCenter.Value, tbSize.Value)
                {
                    ClosedSides = EBoxSide.Top | EBoxSide.Bottom,
                    EdgeSides = EBoxSide.Rear | EBoxSide.Right
                });

                tbSize = new Vector3D(geometry.HitElementDepth, geometry.SlabHeight, bearingXDepth);
                tbCenter = new Point3D(geometry.SlabWidth / 2 + tbSize.Value.X / 2, 0,
                    -geometry.HitElementDepth / 2 - tbSize.Value.Z / 2);
                bearings.Add(new BoxTriangulator(tbCenter.Value, tbSize.Value)
                {
                    ClosedSides = EBoxSide.Top | EBoxSide.Front | EBoxSide.Rear | EBoxSide.Bottom,
                    EdgeSides = EBoxSide.None
                });

                tbSize = new Vector3D(bearingYDepth, geometry.SlabHeight, geometry.HitElementDepth);
                tbCenter = new Point3D(geometry.SlabWidth / 2 + geometry.HitElementDepth + tbSize.Value.X / 2, 0,
                    geometry.HitElementDepth / 2 - tbSize.Value.Z / 2);
                bearings.Add(new BoxTriangulator(tbCenter.Value, tbSize.Value)
                {
                    ClosedSides = EBoxSide.Left | EBoxSide.Right | EBoxSide.Top | EBoxSide.Bottom,
                    EdgeSides = EBoxSide.None
                });

                tbSize = new Vector3D(bearingYDepth, geometry.SlabHeight, bearingXDepth);
                tbCenter = new Point3D(geometry.SlabWidth / 2 + geometry.HitElementDepth + tbSize.Value.X / 2, 0,
                    -geometry.HitElementDepth / 2 - tbSize.Value.Z / 2);
                bearings.Add(new BoxTriangulator(tbCenter.Value, tbSize.Value)
                {
                    ClosedSides = EBoxSide.Top | EBoxSide.Bottom,
                    EdgeSides = EBoxSide.Rear | EBoxSide.Left
                });

                // continue with covered bearings:
                tbSize = default(Vector3D?);
                // The if chain below assigns size, centre and sides in every branch, so this reset
                // only matters for tbEdges. It keeps the last filler's Rear|Left from reaching the
                // offset walls.
                tbCenter = default(Point3D?);
                tbSides = default(EBoxSide?);
                tbEdges = default(EBoxSide?);
                // With both offsets, the X wall grows by HeightOffset above and below, staying
                // centred at y = 0. With one offset, it grows on that side and its centre moves by
                // HeightOffset/2, so the other face stays flush with the slab. Example: SlabHeight
                // 20, HeightOffset 5, Top only give height 25 at y = 2.5, spanning -10 to 15.
                if (xTopBearing & xBottomBearing)
                {
                    tbSize = new Vector3D(geometry.SlabWidth, geometry.SlabHeight + 2 * geometry.HeightOffset, bearingXDepth);
                    tbCenter = new Point3D(0, 0,
                        -geometry.HitElementDepth / 2 - tbSize.Value.Z / 2);
                    // An offset X wall flags Right, Front and Rear, plus Bottom or Top when the
                    // offset is one-sided. The all-Center wall flags Top, Front and Bottom and
                    // marks Rear as an edge.
                    tbSides = EBoxSide.Right | EBoxSide.Front | EBoxSide.Rear;
                }
                else if (xTopBearing)
                {
                    tbSize = new Vector3D(geometry.SlabWidth, geometry.SlabHeight + geometry.HeightOffset, bearingXDepth);
                    tbCenter = new Point3D(0, geometry.HeightOffset / 2,
                        -geometry.HitElementDepth / 2 - tbSize.Value.Z / 2);
                    tbSides = EBoxSide.Right | EBoxSide.Front | EBoxSide.Rear | EBoxSide.Bottom;
                }
                else if (xBottomBearing)
                {
                    tbSize = new Vector3D(geometry.SlabWidth, geometry.SlabHeight + geometry.HeightOffset, bearingXDepth);
                    tbCenter = new Point3D(0, -geometry.HeightOffset / 2,
                        -geometry.HitElementDepth / 2 - tbSize.Value.Z / 2);
                    tbSides = EBoxSide.Right | EBoxSide.Front | EBoxSide.Rear | EBoxSide.Top;
                }
                else
                {
                    tbSize = new Vector3D(geometry.SlabWidth, geometry.SlabHeight, bearingXDepth);
                    tbCenter = new Point3D(0, 0,
                        -geometry.HitElementDepth / 2 - tbSize.Value.Z / 2);
                    tbSides = EBoxSide.Top | EBoxSide.Front | EBoxSide.Bottom;
                    tbEdges = EBoxSide.Rear;
                }
                bearings.Add(tbSize, tbCenter, tbSides, tbEdges);

                // As above, every branch sets size, centre and sides, so this reset only clears
                // tbEdges for the Top and Bottom shapes.
                tbSize = default(Vector3D?);
                tbCenter = default(Point3D?);
                tbSides = default(EBoxSide?);
                tbEdges = default(EBoxSide?);
                // The left side wall uses the same four height shapes, with bearingYDepth as its
                // width and SlabDepth as its length. Only the all-Center shape sets an edge, Left.
                if (yTopBearing & yBottomBearing)
                {
                    tbSize = new Vector3D(bearingYDepth, geometry.SlabHeight + 2 * geometry.HeightOffset, geometry.SlabDepth);
                    tbCenter = new Point3D(-geometry.SlabWidth / 2 - geometry.HitElementDepth - tbSize.Value.X / 2, 0,
                        geometry.HitElementDepth / 2 + tbSize.Value.Z / 2);
                    tbSides = EBoxSide.Right | EBoxSide.Left | EBoxSide.Front | EBoxSide.Rear;
                }
                else if (yTopBearing)
                {
                    tbSize = new Vector3D(bearingYDepth, geometry.SlabHeight + geometry.HeightOffset, geometry.SlabDepth);
                    tbCenter = new Point3D(-geometry.SlabWidth / 2 - geometry.HitElementDepth - tbSize.Value.X / 2, geometry.HeightOffset / 2,
                        geometry.HitElementDepth / 2 + tbSize.Value.Z / 2);
                    tbSides = EBoxSide.Right | EBoxSide.Left | EBoxSide.Front | EBoxSide.Rear | EBoxSide.Bottom;
                }
                else if (yBottomBearing)
                {
                    tbSize = new Vector3D(bearingYDepth, geometry.SlabHeight + geometry.HeightOffset, geometry.SlabDepth);
                    tbCenter = new Point3D(-geometry.SlabWidth / 2 - geometry.HitElementDepth - tbSize.Value.X / 2, -geometry.HeightOffset / 2,
                        geometry.HitElementDepth / 2 + tbSize.Value.Z / 2);
                    tbSides = EBoxSide.Right | EBoxSide.Left | EBoxSide.Front | EBoxSide.Rear | EBoxSide.Top;
                }
                else
                {
                    tbSize = new Vector3D(bearingYDepth, geometry.SlabHeight, geometry.SlabDepth);
                    tbCenter = new Point3D(-geometry.SlabWidth / 2 - geometry.HitElementDepth - tbSize.Value.X / 2, 0,
                        geometry.HitElementDepth / 2 + tbSize.Value.Z / 2);
                    tbSides = EBoxSide.Left | EBoxSide.Top | EBoxSide.Bottom;
                    tbEdges = EBoxSide.Left;
                }
                bearings.Add(tbSize, tbCenter, tbSides, tbEdges);

                tbSize = default(Vector3D?);
                tbCenter = default(Point3D?);
                tbSides = default(EBoxSide?);
                tbEdges = default(EBoxSide?);
                // The right side wall repeats the left one with x mirrored to the +X side. Its
                // all-Center shape flags and marks Right instead of Left.
                if (yTopBearing & yBottomBearing)
                {
                    tbSize = new Vector3D(bearingYDepth, geometry.SlabHeight + 2 * geometry.HeightOffset, geometry.SlabDepth);
                    tbCenter = new Point3D(geometry.SlabWidth / 2 + geometry.HitElementDepth + tbSize.Value.X / 2, 0,
                        geometry.HitElementDepth / 2 + tbSize.Value.Z / 2);
                    tbSides = EBoxSide.Right | EBoxSide.Left | EBoxSide.Front | EBoxSide.Rear;
                }
                else if (yTopBearing)
                {
                    tbSize = new Vector3D(bearingYDepth, geometry.SlabHeight + geometry.HeightOffset, geometry.SlabDepth);
                    tbCenter = new Point3D(geometry.SlabWidth / 2 + geometry.HitElementDepth + tbSize.Value.X / 2, geometry.HeightOffset / 2,
                        geometry.HitElementDepth / 2 + tbSize.Value.Z / 2);
                    tbSides = EBoxSide.Right | EBoxSide.Left | EBoxSide.Front | EBoxSide.Rear | EBoxSide.Bottom;
                }
                else if (yBottomBearing)
                {
                    tbSize = new Vector3D(bearingYDepth, geometry.SlabHeight + geometry.HeightOffset, geometry.SlabDepth);
                    tbCenter = new Point3D(geometry.SlabWidth / 2 + geometry.HitElementDepth + tbSize.Value.X / 2, -geometry.HeightOffset / 2,
                        geometry.HitElementDepth / 2 + tbSize.Value.Z / 2);
                    tbSides = EBoxSide.Right | EBoxSide.Left | EBoxSide.Front | EBoxSide.Rear | EBoxSide.Top;
                }
                else
                {
                    tbSize = new Vector3D(bearingYDepth, geometry.SlabHeight, geometry.SlabDepth);
                    tbCenter = new Point3D(geometry.SlabWidth / 2 + geometry.HitElementDepth + tbSize.Value.X / 2, 0,
                        geometry.HitElementDepth / 2 + tbSize.Value.Z / 2);
                    tbSides = EBoxSide.Right | EBoxSide.Top | EBoxSide.Bottom;
                    tbEdges = EBoxSide.Right;
                }
                bearings.Add(tbSize, tbCenter, tbSides, tbEdges);
            }

            // The result holds nine entries from nine Add calls, in a fixed order: six fillers,
            // then the X wall, the left wall and the right wall.
            return bearings;
        }

        /// <summary>
        /// Gets the triangulators based on the specified <paramref name="geometry" /> for case 4.
        /// </summary>
        /// <param name="geometry">The geometry.</param>
        /// <returns></returns>
        private IEnumerable<BoxTriangulator> GetTriangulatorsCase4(VirtualGeometry geometry)
        {
            // Every centre in this method has this vector added, so the whole layout moves along
            // +X by half the element depth plus half the wall depth. Example: HitElementDepth 20
            // and WallDepth 24 shift each box by 22 in both bearing paths.
            var direction = new Vector3D(geometry.HitElementDepth / 2 + geometry.WallDepth / 2, 0, 0); // this direction is only based upon the actual depth of the wall and going to be repeatedly added in this method...
            // Builds two walls, the X wall behind the slab and the side wall on the -X side, with
            // the three fillers for that side only; nothing is placed on the +X side. The box
            // formulas are those of the case-3 builder plus the shift. The consistent path yields
            // three to five boxes, and the inconsistent path makes five Add calls.
            var bearings = new List<BoxTriangulator>();

            // see PX_Abstempeln_v5.pdf for graphical representation and definition of the cases

            if (geometry.IsConsistentBearing)
            {
                // Wall thicknesses follow the same rule as in the case-3 builder: WallDepth for
                // Center, otherwise the consistent offset width.
                var bearingwidth_X = geometry.ConsistentHeightOffsetXType == HeightOffsetType.Center ? geometry.WallDepth : geometry.ConsistentHeightOffsetXWidth; // see further implementations in further methods...
                var bearingwidth_Y = geometry.ConsistentHeightOffsetYType == HeightOffsetType.Center ? geometry.WallDepth : geometry.ConsistentHeightOffsetYWidth;

                // positive x direction bearings
                var pxBearing = new Vector3D(geometry.HitElementDepth, geometry.SlabHeight, bearingwidth_X);
                // This is the filler directly behind the element, left of the slab, with the same
                // flags as its case-3 counterpart.
                var pxb = new BoxTriangulator(new Point3D(-geometry.SlabWidth / 2 - pxBearing.X / 2, 0,
                    -geometry.HitElementDepth / 2 - pxBearing.Z / 2) + direction, pxBearing);
                pxb.ClosedSides = EBoxSide.Top | EBoxSide.Front | EBoxSide.Rear | EBoxSide.Bottom;
                pxb.EdgeSides = EBoxSide.None;
                bearings.Add(pxb);

                // This filler covers the element's own depth, one HitElementDepth beyond the slab
                // end, in line with the side wall.
                var nyPerpendicularBearingFace = new Vector3D(bearingwidth_Y, geometry.SlabHeight, geometry.HitElementDepth);
                var nyb = new BoxTriangulator(
                    new Point3D(-geometry.HitElementDepth - geometry.SlabWidth / 2 - nyPerpendicularBearingFace.X / 2, 0,
                        geometry.HitElementDepth / 2 - nyPerpendicularBearingFace.Z / 2) + direction, nyPerpendicularBearingFace);
                nyb.ClosedSides = EBoxSide.Left | EBoxSide.Right | EBoxSide.Top | EBoxSide.Bottom;
                nyb.EdgeSides = EBoxSide.None;
                bearings.Add(nyb);

                // The corner box joins the side wall to the X wall. It closes only Top and Bottom
                // and marks Rear and Right as edges.
                var nyBearing = new Vector3D(bearingwidth_Y, geometry.SlabHeight, bearingwidth_X);
                var nyCornerBearing = new BoxTriangulator(
                    new Point3D(-geometry.HitElementDepth - geometry.SlabWidth / 2 - nyBearing.X / 2, 0,
                        -geometry.HitElementDepth / 2 - nyBearing.Z / 2) + direction, nyBearing);
                nyCornerBearing.ClosedSides = EBoxSide.Top | EBoxSide.Bottom;
                nyCornerBearing.EdgeSides = EBoxSide.Rear | EBoxSide.Right;
                bearings.Add(nyCornerBearing);

                // Unlike case 3, the Center X wall here also marks Left as an edge. The Top and
                // Bottom walls below align one face with the slab face, as in the case-2 builder,
                // instead of shifting the centre by HeightOffset/2.
                switch (geometry.ConsistentHeightOffsetXType)
                {
                    case HeightOffsetType.Center:
                        var nxBearing = new Vector3D(geometry.SlabWidth, geometry.SlabHeight, bearingwidth_X);
                        var nxb = new BoxTriangulator(new Point3D(0, 0, -geometry.HitElementDepth / 2 - nxBearing.Z / 2) + direction, nxBearing);
                        nxb.ClosedSides = EBoxSide.Bottom | EBoxSide.Front | EBoxSide.Top;
                        nxb.EdgeSides = EBoxSide.Left | EBoxSide.Rear;
                        bearings.Add(nxb);
                        break;
                    case HeightOffsetType.Top:
                        // Top: centre y = height/2 - SlabHeight/2 keeps the bottom face on the
                        // slab bottom, so the wall rises above the slab.
                        var nxBearingUp = new Vector3D(geometry.SlabWidth, geometry.WallHeightOffset, bearingwidth_X);
                        var nxbUp = new BoxTriangulator(new Point3D(0, nxBearingUp.Y / 2 - geometry.SlabHeight / 2,
                            -geometry.HitElementDepth / 2 - nxBearingUp.Z / 2) + direction, nxBearingUp);
                        // ClosedSides is the only flag set on the Top and Bottom walls; EdgeSides
                        // is not assigned for them.
                        nxbUp.ClosedSides = EBoxSide.Right | EBoxSide.Front | EBoxSide.Rear | EBoxSide.Bottom;
                        bearings.Add(nxbUp);
                        break;
                    case HeightOffsetType.Bottom:
                        var nxBearingDown = new Vector3D(geometry.SlabWidth, geometry.WallHeightOffset, bearingwidth_X);
                        var nxbDown = new BoxTriangulator(new Point3D(0, geometry.SlabHeight / 2 - nxBearingDown.Y / 2, -geometry.HitElementDepth / 2 - nxBearingDown.Z / 2) + direction, nxBearingDown);
                        nxbDown.ClosedSides = EBoxSide.Right | EBoxSide.Front | EBoxSide.Rear | EBoxSide.Top;
                        bearings.Add(nxbDown);
                        break;
                }

                // The side wall starts at the element's front face and runs SlabDepth in +Z, at
                // the x of the side fillers. It takes full height for Center, or WallHeightOffset
                // with a face-aligned centre for Top and Bottom.
                switch (geometry.ConsistentHeightOffsetYType)
                {
                    case HeightOffsetType.Center:
                        // The Center side wall flags Left, Top and Bottom and marks Left as an
                        // edge.
                        var pyBearing = new Vector3D(bearingwidth_Y, geometry.SlabHeight, geometry.SlabDepth);
                        var pyb = new BoxTriangulator(
                            new Point3D(-geometry.SlabWidth / 2 - geometry.HitElementDepth - pyBearing.X / 2, 0,
                                geometry.HitElementDepth / 2 + pyBearing.Z / 2) + direction, pyBearing);
                        pyb.ClosedSides = EBoxSide.Left | EBoxSide.Top | EBoxSide.Bottom;
                        pyb.EdgeSides = EBoxSide.Left;
                        bearings.Add(pyb);
                        break;
                    case HeightOffsetType.Top:
                        // Top: as with the X wall, the bottom face stays on the slab bottom and
                        // every face except Top is flagged.
                        var pyBearingUp = new Vector3D(bearingwidth_Y, geometry.WallHeightOffset, geometry.SlabDepth);
                        var pyUpb = new BoxTriangulator(
                            new Point3D(-geometry.SlabWidth / 2 - geometry.HitElementDepth - pyBearingUp.X / 2, pyBearingUp.Y / 2 - geometry.SlabHeight / 2,
                                geometry.HitElementDepth / 2 + pyBearingUp.Z / 2) + direction, pyBearingUp);
                        pyUpb.ClosedSides = EBoxSide.Left | EBoxSide.Right | EBoxSide.Front | EBoxSide.Rear | EBoxSide.Bottom;
                        bearings.Add(pyUpb);
                        break;
                    case HeightOffsetType.Bottom:
                        var pyBearingDown = new Vector3D(bearingwidth_Y, geometry.WallHeightOffset, geometry.SlabDepth);
                        var pyDownb = new BoxTriangulator(
                            new Point3D(-geometry.SlabWidth / 2 - geometry.HitElementDepth - pyBearingDown.X / 2, geometry.SlabHeight / 2 - pyBearingDown.Y / 2,
                                geometry.HitElementDepth / 2 + pyBearingDown.Z / 2) + direction, pyBearingDown);
                        pyDownb.ClosedSides = EBoxSide.Top | EBoxSide.Left | EBoxSide.Right | EBoxSide.Front | EBoxSide.Rear;
                        bearings.Add(pyDownb);
                        break;
                }
            }
            else // !geometry.IsConsistentBearing
            {
                // +X
                var xTopBearing = geometry.BearingPartsX.Any(p => p.HeightOffsetType == HeightOffsetType.Top);
                // The flags and thicknesses are computed exactly as in the inconsistent path of
                // the case-3 builder, including the WallDepth fallback for all-Center directions.
                var xBottomBearing = geometry.BearingPartsX.Any(p => p.HeightOffsetType == HeightOffsetType.Bottom);
                var yTopBearing = geometry.BearingPartsY.Any(p => p.HeightOffsetType == HeightOffsetType.Top);
                var yBottomBearing = geometry.BearingPartsY.Any(p => p.HeightOffsetType == HeightOffsetType.Bottom);

                var bearingXDepth = xTopBearing | xBottomBearing ? geometry.BearingPartsX.Where(p => p.HeightOffsetType != HeightOffsetType.Center).Max(p => p.get_HeightOffsetWidth(geometry.Unit)) : geometry.WallDepth;
                var bearingYDepth = yTopBearing | yBottomBearing ? geometry.BearingPartsY.Where(p => p.HeightOffsetType != HeightOffsetType.Center).Max(p => p.get_HeightOffsetWidth(geometry.Unit)) : geometry.WallDepth;

                // bearings not covered here:
                var pxBearing = new Vector3D(geometry.HitElementDepth, geometry.SlabHeight, bearingXDepth);
                // These three fillers match the consistent path, with the measured thicknesses in
                // place of the consistent widths.
                var pxb = new BoxTriangulator(new Point3D(-geometry.SlabWidth / 2 - pxBearing.X / 2, 0, -geometry.HitElementDepth / 2 - pxBearing.Z / 2) + direction, pxBearing);
                pxb.ClosedSides = EBoxSide.Top | EBoxSide.Front | EBoxSide.Rear | EBoxSide.Bottom;
                pxb.EdgeSides = EBoxSide.None;
                bearings.Add(pxb);

                var nyBearing = new Vector3D(bearingYDepth, geometry.SlabHeight, geometry.HitElementDepth);
                var nyb = new BoxTriangulator(new Point3D(-geometry.HitElementDepth - geometry.SlabWidth / 2 - nyBearing.X / 2, 0, geometry.HitElementDepth / 2 - nyBearing.Z / 2) + direction, nyBearing);
                nyb.ClosedSides = EBoxSide.Left | EBoxSide.Right | EBoxSide.Top | EBoxSide.Bottom;
                nyb.EdgeSides = EBoxSide.None;
                bearings.Add(nyb);

                var nyCornerBearing = new Vector3D(bearingYDepth, geometry.SlabHeight, bearingXDepth);
                var nyCornerb = new BoxTriangulator(new Point3D(-geometry.HitElementDepth - geometry.SlabWidth / 2 - nyCornerBearing.X / 2, 0, -geometry.HitElementDepth / 2 - nyCornerBearing.Z / 2) + direction, nyCornerBearing);
                nyCornerb.ClosedSides = EBoxSide.Top | EBoxSide.Bottom;
                nyCornerb.EdgeSides = EBoxSide.Rear | EBoxSide.Right;
                bearings.Add(nyCornerb);

                // continue with bearings that are covered:
                Vector3D? tbSize = null;
                // These nullables exist only in this path. They carry each offset wall into the
                // nullable Add overload.
                Point3D? tbCenter = null;
                EBoxSide? tbSides = null;
                EBoxSide? tbEdges = null;
                // The X wall shapes equal the case-3 inconsistent X wall plus the shift, so a
                // one-sided offset moves the centre by HeightOffset/2 rather than aligning a face.
                // The all-Center wall marks Rear and Left as edges.
                if (xTopBearing & xBottomBearing)
                {
                    tbSize = new Vector3D(geometry.SlabWidth, geometry.SlabHeight + 2 * geometry.HeightOffset, bearingXDepth);
                    tbCenter = new Point3D(0, 0, -geometry.HitElementDepth / 2 - tbSize.Value.Z / 2) + direction;
                    tbSides = EBoxSide.Right | EBoxSide.Front | EBoxSide.Rear;
                }
                else if (xTopBearing)
                {
                    tbSize = new Vector3D(geometry.SlabWidth, geometry.SlabHeight + geometry.HeightOffset, bearingXDepth);
                    tbCenter = new Point3D(0, geometry.HeightOffset / 2, -geometry.HitElementDepth / 2 - tbSize.Value.Z / 2) + direction;
                    tbSides = EBoxSide.Right | EBoxSide.Front | EBoxSide.Rear | EBoxSide.Bottom;
                }
                else if (xBottomBearing)
                {
                    tbSize = new Vector3D(geometry.SlabWidth, geometry.SlabHeight + geometry.HeightOffset, bearingXDepth);
                    tbCenter = new Point3D(0, -geometry.HeightOffset / 2, -geometry.HitElementDepth / 2 - tbSize.Value.Z / 2) + direction;
                    tbSides = EBoxSide.Right | EBoxSide.Front | EBoxSide.Rear | EBoxSide.Top;
                }
                else
                {
                    tbSize = new Vector3D(geometry.SlabWidth, geometry.SlabHeight, bearingXDepth);
                    tbCenter = new Point3D(0, 0, -geometry.HitElementDepth / 2 - tbSize.Value.Z / 2) + direction;
                    tbSides = EBoxSide.Top | EBoxSide.Front | EBoxSide.Bottom;
                    tbEdges = EBoxSide.Rear | EBoxSide.Left;
                }
                bearings.Add(tbSize, tbCenter, tbSides, tbEdges);

                // Every branch below sets size, centre and sides, so this reset only matters for
                // tbEdges. It keeps the all-Center X wall's edges from carrying into the side
                // wall.
                tbSize = null;
                tbCenter = null;
                tbSides = null;
                tbEdges = null;
                // The side wall uses the same four shapes as the left wall of case 3, shifted,
                // with Left as the edge of the all-Center shape.
                if (yTopBearing & yBottomBearing)
                {
                    tbSize = new Vector3D(bearingYDepth, geometry.SlabHeight + 2 * geometry.HeightOffset, geometry.SlabDepth);
                    tbCenter = new Point3D(-geometry.SlabWidth / 2 - geometry.HitElementDepth - tbSize.Value.X / 2, 0, geometry.HitElementDepth / 2 + tbSize.Value.Z / 2) + direction;
                    tbSides = EBoxSide.Left | EBoxSide.Right | EBoxSide.Front | EBoxSide.Rear;
                }
                else if (yTopBearing)
                {
                    tbSize = new Vector3D(bearingYDepth, geometry.SlabHeight + geometry.HeightOffset, geometry.SlabDepth);
                    tbCenter = new Point3D(-geometry.SlabWidth / 2 - geometry.HitElementDepth - tbSize.Value.X / 2, geometry.HeightOffset / 2, geometry.HitElementDepth / 2 + tbSize.Value.Z / 2) + direction;
                    tbSides = EBoxSide.Left | EBoxSide.Right | EBoxSide.Front | EBoxSide.Rear | EBoxSide.Bottom;
                }
                else if (yBottomBearing)
                {
                    tbSize = new Vector3D(bearingYDepth, geometry.SlabHeight + geometry.HeightOffset, geometry.SlabDepth);
                    tbCenter = new Point3D(-geometry.SlabWidth / 2 - geometry.HitElementDepth - tbSize.Value.X / 2, -geometry.HeightOffset / 2, geometry.HitElementDepth / 2 + tbSize.Value.Z / 2) + direction;
                    tbSides = EBoxSide.Top | EBoxSide.Left | EBoxSide.Right | EBoxSide.Front | EBoxSide.Rear;
                }
                else
                {
                    tbSize = new Vector3D(bearingYDepth, geometry.SlabHeight, geometry.SlabDepth);
                    tbCenter = new Point3D(-geometry.SlabWidth / 2 - geometry.HitElementDepth - tbSize.Value.X / 2, 0, geometry.HitElementDepth / 2 + tbSize.Value.Z / 2) + direction;
                    tbSides = EBoxSide.Left | EBoxSide.Bottom | EBoxSide.Top;
                    tbEdges = EBoxSide.Left;
                }
                bearings.Add(tbSize, tbCenter, tbSides, tbEdges);
            }

            // The consistent path returns three fillers plus one box for each switch whose type
            // matched. The inconsistent path returns three fillers and passes two more sets of
            // values to the nullable Add overload.
            return bearings;
        }

        /// <summary>
        /// Gets the triangulators based on the specified <paramref name="geometry" /> for case 5.
        /// </summary>
        /// <param name="geometry">The geometry.</param>
        /// <returns></returns>
        private IEnumerable<BoxTriangulator> GetTriangulatorsCase5(VirtualGeometry geometry)
        {
            // Builds at most two boxes inside the slab outline rather than around it. Every box
            // hangs off one anchor point at the slab's left edge and extends in +X and -Z from it.
            // The space they cover is the slab width and depth reduced by SlabLkx_Case5 or
            // SlabLky_Case5 and by HitElementDepth.
            var bearings = new List<BoxTriangulator>();
            // This anchor vector is added to every centre: x = -SlabWidth/2 and z = SlabDepth/2 -
            // SlabLky_Case5 - HitElementDepth. Centres are written as (size.X/2, y, -size.Z/2)
            // relative to it, so each X-anchored box has its left face at the anchor x and its
            // front face at the anchor z. Example: SlabDepth 200, SlabLky_Case5 15 and
            // HitElementDepth 20 give anchor z = 100 - 35 = 65.
            var slabdepthMINUSsabbearing = new Vector3D(-geometry.SlabWidth / 2, 0,
                geometry.SlabDepth / 2 - geometry.SlabLky_Case5 - geometry.HitElementDepth);
            // This is the length along X of the X box and of the whole-area box. Example:
            // SlabWidth 100, SlabLkx_Case5 10 and HitElementDepth 20 give 70, so from the anchor
            // at x = -50 a box reaches x = 20.
            var sizeMINUSslabbearing_X = geometry.SlabWidth - geometry.SlabLkx_Case5 - geometry.HitElementDepth;
            // This is the length along Z of the Y box and of the whole-area box. With the numbers
            // above, 200 - 15 - 20 = 165, so a box reaches from z = 65 down to z = -100.
            var sizeMINUSslabbearing_Y = geometry.SlabDepth - geometry.SlabLky_Case5 - geometry.HitElementDepth;

            if (geometry.IsConsistentBearing)
            {
                // When both types are Center, one full-height box covers the whole area, 70 by 165
                // in the example. It flags Left, Front, Top and Bottom.
                if (Equals(geometry.ConsistentHeightOffsetXType, HeightOffsetType.Center) && Equals(geometry.ConsistentHeightOffsetYType, HeightOffsetType.Center))
                {
                    var bearingCenter = new Vector3D(sizeMINUSslabbearing_X, geometry.SlabHeight, sizeMINUSslabbearing_Y);
                    var bc = new BoxTriangulator(new Point3D(bearingCenter.X / 2, 0, -bearingCenter.Z / 2) + slabdepthMINUSsabbearing, bearingCenter);
                    bc.ClosedSides = EBoxSide.Left | EBoxSide.Front | EBoxSide.Top | EBoxSide.Bottom;
                    bearings.Add(bc);
                }
                else if (Equals(geometry.ConsistentHeightOffsetXType, HeightOffsetType.Center) ^ Equals(geometry.ConsistentHeightOffsetYType, HeightOffsetType.Center))
                {
                    // Exactly one type is Center here. Both switches handle only Top and Bottom,
                    // so the Center direction adds no box, and the other direction adds one box
                    // when its type is Top or Bottom.
                    EBoxSide sides;
                    switch (geometry.ConsistentHeightOffsetXType)
                    {
                        case HeightOffsetType.Bottom:
                            // The X box runs the full X length from the anchor, is
                            // WallHeightOffset high and is as thick as the consistent X width. Its
                            // centre y is -HeightOffset/2 for Bottom and +HeightOffset/2 for Top,
                            // with the opposite face left out of the flags.
                            var bearingBottomXside = new Vector3D(sizeMINUSslabbearing_X, geometry.WallHeightOffset, geometry.ConsistentHeightOffsetXWidth);
                            var bBbottomX = new BoxTriangulator(new Point3D(bearingBottomXside.X / 2, -geometry.HeightOffset / 2, -bearingBottomXside.Z / 2) + slabdepthMINUSsabbearing, bearingBottomXside);
                            sides = EBoxSide.Left | EBoxSide.Front | EBoxSide.Rear | EBoxSide.Top;
                            bBbottomX.ClosedSides = sides;
                            bearings.Add(bBbottomX);
                            break;
                        case HeightOffsetType.Top:
                            var bearingTopXSide = new Vector3D(sizeMINUSslabbearing_X, geometry.WallHeightOffset, geometry.ConsistentHeightOffsetXWidth);
                            var bBtopX = new BoxTriangulator(new Point3D(bearingTopXSide.X / 2, geometry.HeightOffset / 2, -bearingTopXSide.Z / 2) + slabdepthMINUSsabbearing, bearingTopXSide);
                            sides = EBoxSide.Left | EBoxSide.Front | EBoxSide.Rear | EBoxSide.Bottom;
                            bBtopX.ClosedSides = sides;
                            bearings.Add(bBtopX);
                            break;
                    }

                    switch (geometry.ConsistentHeightOffsetYType)
                    {
                        case HeightOffsetType.Bottom:
                            var bearingBottomYSide = new Vector3D(geometry.ConsistentHeightOffsetYWidth, geometry.WallHeightOffset, sizeMINUSslabbearing_Y);
                            // The Y box sits at the far X end. Its centre x =
                            // sizeMINUSslabbearing_X - width/2 puts its right face at the anchor x
                            // plus that length, and it runs the full Z length back from the anchor
                            // face.
                            var bBbottomY = new BoxTriangulator(new Point3D(sizeMINUSslabbearing_X - bearingBottomYSide.X / 2, -geometry.HeightOffset / 2, -bearingBottomYSide.Z / 2) + slabdepthMINUSsabbearing, bearingBottomYSide);
                            sides = EBoxSide.Front | EBoxSide.Right | EBoxSide.Left | EBoxSide.Top;
                            bBbottomY.ClosedSides = sides;
                            bearings.Add(bBbottomY);
                            break;
                        case HeightOffsetType.Top:
                            var bearingTopYSide = new Vector3D(geometry.ConsistentHeightOffsetYWidth, geometry.WallHeightOffset, sizeMINUSslabbearing_Y);
                            var bBtopY = new BoxTriangulator(new Point3D(sizeMINUSslabbearing_X - bearingTopYSide.X / 2, geometry.HeightOffset / 2, -bearingTopYSide.Z / 2) + slabdepthMINUSsabbearing, bearingTopYSide);
                            sides = EBoxSide.Front | EBoxSide.Right | EBoxSide.Left | EBoxSide.Bottom;
                            bBtopY.ClosedSides = sides;
                            bearings.Add(bBtopY);
                            break;
                    }
                }
                else
                {
                    // Neither type is Center, so both switches can add a box. The X box is built
                    // exactly as in the branch above.
                    switch (geometry.ConsistentHeightOffsetXType)
                    {
                        case HeightOffsetType.Bottom:
                            var bBottomX = new Vector3D(sizeMINUSslabbearing_X, geometry.WallHeightOffset,
                                geometry.ConsistentHeightOffsetXWidth);
                            var bBbottomX = new BoxTriangulator(
                                new Point3D(bBottomX.X / 2, -geometry.HeightOffset / 2, -bBottomX.Z / 2) +
                                slabdepthMINUSsabbearing, bBottomX);
                            bBbottomX.ClosedSides = EBoxSide.Left | EBoxSide.Front | EBoxSide.Rear | EBoxSide.Top;
                            bearings.Add(bBbottomX);
                            break;
                        case HeightOffsetType.Top:
                            var bTopX = new Vector3D(sizeMINUSslabbearing_X, geometry.WallHeightOffset,
                                geometry.ConsistentHeightOffsetXWidth);
                            var bBtopX = new BoxTriangulator(
                                new Point3D(bTopX.X / 2, geometry.HeightOffset / 2, -bTopX.Z / 2) +
                                slabdepthMINUSsabbearing, bTopX);
                            bBtopX.ClosedSides = EBoxSide.Left | EBoxSide.Front | EBoxSide.Rear | EBoxSide.Bottom;
                            bearings.Add(bBtopX);
                            break;
                    }

                    switch (geometry.ConsistentHeightOffsetYType)
                    {
                        case HeightOffsetType.Bottom:
                            // The Y box is shortened by the X box's thickness, and its centre is
                            // pushed back by that thickness, so it starts where the X box ends
                            // instead of overlapping it. Example: a Z length of 165 and an X width
                            // of 24 give a box 141 deep, spanning anchor z - 24 to anchor z - 165.
                            var bBottomY = new Vector3D(geometry.ConsistentHeightOffsetYWidth,
                                geometry.WallHeightOffset,
                                sizeMINUSslabbearing_Y - geometry.ConsistentHeightOffsetXWidth);
                            var bBbottomY = new BoxTriangulator(
                                new Point3D(
                                    sizeMINUSslabbearing_X - bBottomY.X / 2,
                                    -geometry.HeightOffset / 2,
                                    -bBottomY.Z / 2 - geometry.ConsistentHeightOffsetXWidth) +
                                slabdepthMINUSsabbearing, bBottomY);
                            bBbottomY.ClosedSides = EBoxSide.Front | EBoxSide.Right | EBoxSide.Left | EBoxSide.Top;
                            bearings.Add(bBbottomY);
                            break;
                        case HeightOffsetType.Top:
                            var bTopY = new Vector3D(geometry.ConsistentHeightOffsetYWidth, geometry.WallHeightOffset,
                                sizeMINUSslabbearing_Y - geometry.ConsistentHeightOffsetXWidth);
                            var bBtopY = new BoxTriangulator(
                                new Point3D(sizeMINUSslabbearing_X - bTopY.X / 2,
                                    geometry.HeightOffset / 2,
                                    -bTopY.Z / 2 - geometry.ConsistentHeightOffsetXWidth) +
                                slabdepthMINUSsabbearing, bTopY);
                            bBtopY.ClosedSides = EBoxSide.Front | EBoxSide.Right | EBoxSide.Left | EBoxSide.Bottom;
                            bearings.Add(bBtopY);
                            break;
                    }
                }
            }
            else // !geometry.IsConsistentBearing
            {
                // Only whether any part in each direction is Top or Bottom is kept; the part count
                // does not matter.
                var topXBearing = geometry.BearingPartsX.Any(p => p.HeightOffsetType == HeightOffsetType.Top);
                var bottomXBearing = geometry.BearingPartsX.Any(p => p.HeightOffsetType == HeightOffsetType.Bottom);
                var topYBearing = geometry.BearingPartsY.Any(p => p.HeightOffsetType == HeightOffsetType.Top);
                var bottomYBearing = geometry.BearingPartsY.Any(p => p.HeightOffsetType == HeightOffsetType.Bottom);

                // The widest non-Center width per direction, in geometry.Unit, becomes that box's
                // thickness. Max runs only when the direction has a Top or Bottom part, which also
                // decides below whether that direction's box is built.
                var depthX = topXBearing | bottomXBearing ? geometry.BearingPartsX.Where(p => p.HeightOffsetType != HeightOffsetType.Center).Max(p => p.get_HeightOffsetWidth(geometry.Unit)) : geometry.WallDepth;
                var depthY = topYBearing | bottomYBearing ? geometry.BearingPartsY.Where(p => p.HeightOffsetType != HeightOffsetType.Center).Max(p => p.get_HeightOffsetWidth(geometry.Unit)) : geometry.WallDepth;

                if (topXBearing | bottomXBearing)
                {
                    // Height grows by HeightOffset for each offset side. Example: SlabHeight 20
                    // and HeightOffset 5 give 30 with both offsets and 25 with one.
                    var additionalHeightOfSlab = topXBearing & bottomXBearing ? geometry.SlabHeight + 2 * geometry.HeightOffset : geometry.SlabHeight + geometry.HeightOffset;
                    // bearingOffset stays 0 when both offsets exist, keeping the box centred on
                    // the slab. A one-sided offset shifts it by HeightOffset/2 toward that side
                    // and adds the opposite face to the flags. Example: Top only gives y = 2.5,
                    // spanning -10 to 15.
                    var bearingOffset = 0.0;
                    EBoxSide sides = EBoxSide.Left | EBoxSide.Front | EBoxSide.Rear;
                    if (topXBearing && !bottomXBearing)
                    {
                        bearingOffset = geometry.HeightOffset / 2;
                        sides |= EBoxSide.Bottom;
                    }
                    else if (!topXBearing & bottomXBearing)
                    {
                        bearingOffset = -geometry.HeightOffset / 2;
                        sides |= EBoxSide.Top;
                    }
                    var bearingSize = new Vector3D(sizeMINUSslabbearing_X, additionalHeightOfSlab, depthX);
                    var b = new BoxTriangulator(new Point3D(bearingSize.X / 2, bearingOffset, -bearingSize.Z / 2) + slabdepthMINUSsabbearing, bearingSize);
                    b.ClosedSides = sides;
                    bearings.Add(b);
                }

                if (topYBearing | bottomYBearing)
                {
                    var additionalHeightOfSlab = topYBearing & bottomYBearing ? geometry.SlabHeight + 2 * geometry.HeightOffset : geometry.SlabHeight + geometry.HeightOffset;
                    var bearingOffset = 0.0;
                    // The Y box starts with Right, Left and Front flagged; Rear is never added to
                    // it.
                    EBoxSide sides = EBoxSide.Right | EBoxSide.Left | EBoxSide.Front;
                    if (topYBearing && !bottomYBearing)
                    {
                        bearingOffset = geometry.HeightOffset / 2;
                        sides |= EBoxSide.Bottom;
                    }
                    else if (!topYBearing & bottomYBearing)
                    {
                        bearingOffset = -geometry.HeightOffset / 2;
                        sides |= EBoxSide.Top;
                    }
                    var bearingSize = new Vector3D(depthY, additionalHeightOfSlab, sizeMINUSslabbearing_Y);
                    // The Y box's centre puts its right face at the far end of the X length and
                    // its front face at the anchor z, before any shortening.
                    var bearingCenter = new Point3D(sizeMINUSslabbearing_X - bearingSize.X / 2, bearingOffset, -bearingSize.Z / 2) + slabdepthMINUSsabbearing;
                    // When an X box exists, the Y box gives up the first depthX of its Z length.
                    // Its size shrinks by depthX and its centre moves depthX/2 in -Z, so the far
                    // face stays put and the near face retreats to anchor z - depthX. Example:
                    // length 165 and depthX 22 leave 143, spanning anchor z - 22 to anchor z -
                    // 165.
                    if (topXBearing | bottomXBearing)
                    {
                        bearingSize -= new Vector3D(0, 0, depthX);
                        bearingCenter -= 0.5 * new Vector3D(0, 0, depthX);
                    }
                    var b = new BoxTriangulator(bearingCenter, bearingSize);
                    b.ClosedSides = sides;
                    bearings.Add(b);
                }

                // The whole-area box is added only when no part in either direction has an offset,
                // and it matches the consistent both-Center box. When only one direction has
                // offsets, only that direction's box is returned.
                if (!(topXBearing | bottomXBearing | topYBearing | bottomYBearing))
                {
                    // bearings not covered here:
                    var wholeSlabBearing = new Vector3D(sizeMINUSslabbearing_X, geometry.SlabHeight, sizeMINUSslabbearing_Y);
                    var w = new BoxTriangulator(new Point3D(wholeSlabBearing.X / 2, 0, -wholeSlabBearing.Z / 2) + slabdepthMINUSsabbearing, wholeSlabBearing);
                    w.ClosedSides = EBoxSide.Left | EBoxSide.Front | EBoxSide.Top | EBoxSide.Bottom;
                    bearings.Add(w);
                }
            }
            // The inconsistent path always returns one or two boxes; the consistent path returns
            // up to two.
            return bearings;
        }
    }
}
