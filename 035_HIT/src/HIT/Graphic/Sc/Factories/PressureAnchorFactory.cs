/*
 * Builds the drawings of a pressure anchor in front, side and top view as vp_PartPicture groups
 * for a viewport. The front view holds only the disc and nut pictures from DiscFactory and
 * NutsFactory. The side and top views also trace a closed outline of the bar with its wider head
 * and move it to the anchor's start position. Without a box the outline becomes one light grey
 * polygon. With a box, PolygonFactory.CreatePolygonWithClipping receives the outline and three
 * rectangles (box with plate, disc, nut), and the disc and nut pictures are added after the
 * polygons it returns.
 */
using SellaVia.Math;
using SellaVia.ViewGraphic;
using HIT.Data.Graphic.Sc;
using System.Collections.Generic;
using System.Drawing;
using HIT.Contract.Sc;

namespace HIT.Graphic.Sc.Factories
{
    /// <summary>
    /// Stateless helpers: each call builds a new vp_PartPicture for the given viewport and returns
    /// it to the caller.
    /// </summary>
    internal static class PressureAnchorFactory
    {
        /// <summary>
        /// Returns a group with just the disc's and nut's front pictures, disc added first; no bar
        /// outline is traced for this view.
        /// </summary>
        public static vp_PartPicture CreatePressureAnchorFrontView(
            vp_Viewport viewport,
            IScPressureAnchor anchor,
            IScProtectiveBox box = null)
        {
            var part = new vp_PartPicture(viewport);

            var disc = DiscFactory.CreateDiscFrontView(viewport, anchor.Disc);
            var nut = NutsFactory.CreateNutFrontView(viewport, anchor.Nut);

            part.Add(disc);
            part.Add(nut);

            return part;
        }

        /// <summary>
        /// Side view: horizontal axis is the anchor's model Y and vertical axis its model Z, as the
        /// translations below show. The plate is read only when a box is given.
        /// </summary>
        public static vp_PartPicture CreatePressureAnchorSideView(
            vp_Viewport viewport,
            IScPressureAnchor anchor,
            IScProtectiveBox box = null,
            ISCTaperedHolePlate plate = null)
        {
            var part = new vp_PartPicture(viewport);

            // Each point is the previous one plus a step. With BarDiameter 20, Length 100,
            // HeadDepth 10 and HeadWidth 40 the points come out as (0,-10), (90,-10), (90,-20),
            // (100,-20), (100,20), (90,20), (90,10), (0,10): a shaft followed by a head rectangle.
            var contour = new List<Vector2D>();
            var p0 = new Vector2D();
            p0.Translate(0, -anchor.BarDiameter / 2);

            var p1 = new Vector2D(anchor.Length - anchor.HeadDepth, 0);
            p1 += p0;

            var p2 = new Vector2D(0, -(anchor.HeadWidth - anchor.BarDiameter) / 2);
            p2 += p1;

            var p3 = new Vector2D(anchor.HeadDepth, 0);
            p3 += p2;

            var p4 = new Vector2D(0, anchor.HeadWidth);
            p4 += p3;

            var p5 = new Vector2D(-anchor.HeadDepth, 0);
            p5 += p4;

            var p6 = new Vector2D(0, -(anchor.HeadWidth - anchor.BarDiameter) / 2);
            p6 += p5;

            // Unlike the others, p7 is not added to p6 but set directly, closing the outline on
            // the bar's upper edge at the start.
            var p7 = new Vector2D(0, anchor.BarDiameter / 2);
            contour.Add(p0);
            contour.Add(p1);
            contour.Add(p2);
            contour.Add(p3);
            contour.Add(p4);
            contour.Add(p5);
            contour.Add(p6);
            contour.Add(p7);

            // Moves the whole outline from the local origin to the anchor's start position, taking
            // its Y and Z for the two drawing axes.
            contour.ForEach(n => n.Translate(anchor.StartPosition.Y, anchor.StartPosition.Z));

            if (box == null)
            {
                var polygon = PolygonFactory.CreatePolygon(viewport, contour);
                polygon.FillColor = Color.LightGray;
                part.Add(polygon);
            }
            else
            {
                // Three clipping rectangles are collected in order: box with plate, disc, nut.
                // Disc and nut rectangles are built at the local origin and then moved to their
                // own start positions.
                var clippingParts = new List<List<Vector2D>>();
                var clippingPart = new List<Vector2D>();
                // The box rectangle runs horizontally from minus the plate depth to the box depth,
                // so plate must be non-null whenever box is given.
                var d0 = -plate.Depth;
                clippingPart.Add(new Vector2D(d0, 0));
                clippingPart.Add(new Vector2D(box.Depth, 0));
                clippingPart.Add(new Vector2D(box.Depth, box.Height));
                clippingPart.Add(new Vector2D(d0, box.Height));
                clippingParts.Add(clippingPart);
                clippingPart = new List<Vector2D>();
                var d = anchor.Disc.OuterDiameter / 2d;
                clippingPart.Add(new Vector2D(0, -d));
                clippingPart.Add(new Vector2D(anchor.Disc.Thickness, -d));
                clippingPart.Add(new Vector2D(anchor.Disc.Thickness, d));
                clippingPart.Add(new Vector2D(0, d));
                clippingPart.ForEach(n => n.Translate(anchor.Disc.StartPosition.Y, anchor.Disc.StartPosition.Z));
                clippingParts.Add(clippingPart);
                clippingPart = new List<Vector2D>();
                d = anchor.Nut.CornerWidth / 2d;
                clippingPart.Add(new Vector2D(0, -d));
                clippingPart.Add(new Vector2D(anchor.Nut.Height, -d));
                clippingPart.Add(new Vector2D(anchor.Nut.Height, d));
                clippingPart.Add(new Vector2D(0, d));
                clippingPart.ForEach(n => n.Translate(anchor.Nut.StartPosition.Y, anchor.Nut.StartPosition.Z));
                clippingParts.Add(clippingPart);
                var polygons = PolygonFactory.CreatePolygonWithClipping(viewport, contour, clippingParts);
                polygons.ForEach(n => { n.FillColor = Color.LightGray; part.Add(n); });

                // Disc and nut side pictures are added only in the box case; without a box the
                // side view holds the bar alone.
                var disc = DiscFactory.CreateDiscSideView(viewport, anchor.Disc);
                var nut = NutsFactory.CreateNutSideView(viewport, anchor.Nut);

                part.Add(disc);
                part.Add(nut);
            }

            return part;
        }


        /// <summary>
        /// Top view: same outline as the side view, but the head spans HeadLength instead of
        /// HeadWidth, and the drawing axes are model X and Y.
        /// </summary>
        public static vp_PartPicture CreatePressureAnchorTopView(vp_Viewport viewport,
            IScPressureAnchor anchor,
            IScProtectiveBox box = null,
            ISCTaperedHolePlate plate = null)
        {
            var part = new vp_PartPicture(viewport);

            var contour = new List<Vector2D>();
            var p0 = new Vector2D();
            p0.Translate(0, -anchor.BarDiameter / 2);

            var p1 = new Vector2D(anchor.Length - anchor.HeadDepth, 0);
            p1 += p0;

            var p2 = new Vector2D(0, -(anchor.HeadLength - anchor.BarDiameter) / 2);
            p2 += p1;

            var p3 = new Vector2D(anchor.HeadDepth, 0);
            p3 += p2;

            var p4 = new Vector2D(0, anchor.HeadLength);
            p4 += p3;

            var p5 = new Vector2D(-anchor.HeadDepth, 0);
            p5 += p4;

            var p6 = new Vector2D(0, -(anchor.HeadLength - anchor.BarDiameter) / 2);
            p6 += p5;

            var p7 = new Vector2D(0, anchor.BarDiameter / 2);
            contour.Add(p0);
            contour.Add(p1);
            contour.Add(p2);
            contour.Add(p3);
            contour.Add(p4);
            contour.Add(p5);
            contour.Add(p6);
            contour.Add(p7);

            // The outline is rotated first, about the local origin, then moved to the start's X
            // and Y, so the bar's length runs along the drawing's vertical axis; the disc and nut
            // rectangles below are laid out to match.
            contour.ForEach(n =>
                {
                    n.Rotate(90);
                    n.Translate(anchor.StartPosition.X, anchor.StartPosition.Y);
                });

            if (box == null)
            {
                var polygon = PolygonFactory.CreatePolygon(viewport, contour);
                polygon.FillColor = Color.LightGray;
                part.Add(polygon);
            }
            else
            {
                var clippingParts = new List<List<Vector2D>>();
                var clippingPart = new List<Vector2D>();
                // The box rectangle here spans box width horizontally and from minus the plate
                // depth to the box depth vertically.
                var d = -plate.Depth;
                clippingPart.Add(new Vector2D(0, d));
                clippingPart.Add(new Vector2D(box.Width, d));
                clippingPart.Add(new Vector2D(box.Width, box.Depth));
                clippingPart.Add(new Vector2D(0, box.Depth));
                clippingParts.Add(clippingPart);
                clippingPart = new List<Vector2D>();
                clippingPart.Add(new Vector2D(-anchor.Disc.OuterDiameter / 2, 0));
                clippingPart.Add(new Vector2D(anchor.Disc.OuterDiameter / 2, 0));
                clippingPart.Add(new Vector2D(anchor.Disc.OuterDiameter / 2, anchor.Disc.Thickness));
                clippingPart.Add(new Vector2D(-anchor.Disc.OuterDiameter / 2, anchor.Disc.Thickness));
                clippingPart.ForEach(n => n.Translate(anchor.Disc.StartPosition.X, anchor.Disc.StartPosition.Y));
                clippingParts.Add(clippingPart);
                clippingPart = new List<Vector2D>();
                // In this view the nut rectangle is WrenchSize wide; the side view uses
                // CornerWidth.
                clippingPart.Add(new Vector2D(-anchor.Nut.WrenchSize / 2, 0));
                clippingPart.Add(new Vector2D(anchor.Nut.WrenchSize / 2, 0));
                clippingPart.Add(new Vector2D(anchor.Nut.WrenchSize / 2, anchor.Nut.Height));
                clippingPart.Add(new Vector2D(-anchor.Nut.WrenchSize / 2, anchor.Nut.Height));
                clippingPart.ForEach(n => n.Translate(anchor.Nut.StartPosition.X, anchor.Nut.StartPosition.Y));
                clippingParts.Add(clippingPart);
                var polygons = PolygonFactory.CreatePolygonWithClipping(viewport, contour, clippingParts);
                polygons.ForEach(n => { n.FillColor = Color.LightGray; part.Add(n); });
                var disc = DiscFactory.CreateDiscTopView(viewport, anchor.Disc);
                var nut = NutsFactory.CreateNutTopView(viewport, anchor.Nut);
                part.Add(disc);
                part.Add(nut);
            }

            return part;
        }
    }
}
