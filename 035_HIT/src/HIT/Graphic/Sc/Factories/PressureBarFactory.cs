/*
 * Builds front, top and side drawings of a pressure bar made of straight reinforcement parts. Each
 * straight part's contour from ReinforcementFactory.GetContour is moved along the bar by the
 * summed lengths of the parts before it, then placed at the bar's start position. The first
 * contour is cut against box-with-plate, disc and nut rectangles through
 * PolygonFactory.CreatePolygonWithClipping. The last contour is drawn whole with a blue gradient.
 * Disc and nut pictures come last.
 */
using SellaVia.Math;
using SellaVia.ViewGraphic;
using HIT.Data.Graphic.Sc;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using HIT.Contract.Sc;

namespace HIT.Graphic.Sc.Factories
{
    internal static class PressureBarFactory
    {
        /// <summary>
        /// Front view holds only the disc and nut pictures.
        /// </summary>
        public static vp_PartPicture CreatePressureBarFrontView(
            vp_Viewport viewport,
            IScPressureBar bar,
            IScProtectiveBox box = null)
        {
            var part = new vp_PartPicture(viewport);

            var disc = DiscFactory.CreateDiscFrontView(viewport, bar.Disc);
            var nut = NutsFactory.CreateNutFrontView(viewport, bar.Nut);

            part.Add(disc);
            part.Add(nut);

            return part;
        }

        /// <summary>
        /// Top view uses model X and Y. box and plate are dereferenced without a null check, so
        /// both must be supplied despite their null defaults.
        /// </summary>
        public static vp_PartPicture CreatePressureBarTopView(vp_Viewport viewport,
            IScPressureBar bar,
            IScProtectiveBox box = null,
            ISCTaperedHolePlate plate = null)
        {
            var part = new vp_PartPicture(viewport);

            var length = 0d;
            var contours = new List<List<Vector2D>>();
            // Only straight parts are taken; others are skipped and add no length. With straight
            // parts of length 500 and 300, the second contour is shifted by 500 before rotating,
            // so it starts where the first ends.
            foreach (var item in bar.BarParts.OfType<IScReinforcementBarPartStraight>())
            {
                var contour = ReinforcementFactory.GetContour(item);
                contour.ForEach(n => n.Translate(length, 0));
                contour.ForEach(n => n.Rotate(90));
                contour.ForEach(n => n.Translate(bar.StartPosition.X, bar.StartPosition.Y));
                length += item.Length;
                contours.Add(contour);
            }

            var clippingParts = new List<List<Vector2D>>();
            var clippingPart = new List<Vector2D>();
            var d = -plate.Depth;
            clippingPart.Add(new Vector2D(0, d));
            clippingPart.Add(new Vector2D(box.Width, d));
            clippingPart.Add(new Vector2D(box.Width, box.Depth));
            clippingPart.Add(new Vector2D(0, box.Depth));
            clippingParts.Add(clippingPart);
            clippingPart = new List<Vector2D>();
            d = bar.Disc.OuterDiameter / 2d;
            clippingPart.Add(new Vector2D(-d, 0));
            clippingPart.Add(new Vector2D(d, 0));
            clippingPart.Add(new Vector2D(d, bar.Disc.Thickness));
            clippingPart.Add(new Vector2D(-d, bar.Disc.Thickness));
            clippingPart.ForEach(n => n.Translate(bar.Disc.StartPosition.X, bar.Disc.StartPosition.Y));
            clippingParts.Add(clippingPart);
            clippingPart = new List<Vector2D>();
            d = bar.Nut.CornerWidth / 2d;
            clippingPart.Add(new Vector2D(-d, 0));
            clippingPart.Add(new Vector2D(d, 0));
            clippingPart.Add(new Vector2D(d, bar.Nut.Height));
            clippingPart.Add(new Vector2D(-d, bar.Nut.Height));
            clippingPart.ForEach(n => n.Translate(bar.Nut.StartPosition.X, bar.Nut.StartPosition.Y));
            clippingParts.Add(clippingPart);
            // Every polygon returned must be a vp_PolygonWithColourGradient, since the 'as' cast
            // result is used directly. The extra true argument is passed only in this view.
            PolygonFactory.CreatePolygonWithClipping(
                viewport,
                contours.First(),
                clippingParts,
                true)
                .ForEach(n =>
                {
                    (n as vp_PolygonWithColourGradient).ColourGradient = true;
                    part.Add(n);
                });
            // If there is only one straight part, First and Last are the same contour, so it is
            // drawn both clipped and whole. With no straight parts, First throws
            // InvalidOperationException.
            var theOne = PolygonFactory.CreatePolygon(viewport, contours.Last()) as vp_PolygonWithColourGradient;
            theOne.ColourGradient = true;
            theOne.Color1 = Color.RoyalBlue;
            theOne.Color2 = Color.DeepSkyBlue;
            part.Add(theOne);

            var disc = DiscFactory.CreateDiscTopView(viewport, bar.Disc);
            var nut = NutsFactory.CreateNutTopView(viewport, bar.Nut);
            part.Add(disc);
            part.Add(nut);
            return part;
        }

        public static vp_PartPicture CreatePressureBarSideView(
            vp_Viewport viewport,
            IScPressureBar bar,
            IScProtectiveBox box = null,
            ISCTaperedHolePlate plate = null)
        {
            var part = new vp_PartPicture(viewport);

            var length = 0d;
            var contours = new List<List<Vector2D>>();
            // Side view uses model Y and Z and does not rotate, so parts stay along the horizontal
            // axis.
            foreach (var item in bar.BarParts.OfType<IScReinforcementBarPartStraight>())
            {
                var contour = ReinforcementFactory.GetContour(item);
                contour.ForEach(n => n.Translate(length, 0));
                contour.ForEach(n => n.Translate(bar.StartPosition.Y, bar.StartPosition.Z));
                length += item.Length;
                contours.Add(contour);
            }

            // The box rectangle spans from minus the plate depth to the box depth and from 0 to
            // box height.
            var clippingParts = new List<List<Vector2D>>();
            var clippingPart = new List<Vector2D>();
            clippingPart.Add(new Vector2D(-plate.Depth, 0));
            clippingPart.Add(new Vector2D(box.Depth, 0));
            clippingPart.Add(new Vector2D(box.Depth, box.Height));
            clippingPart.Add(new Vector2D(-plate.Depth, box.Height));
            clippingParts.Add(clippingPart);
            clippingPart = new List<Vector2D>();
            var d = bar.Disc.OuterDiameter / 2d;
            clippingPart.Add(new Vector2D(0, -d));
            clippingPart.Add(new Vector2D(bar.Disc.Thickness, -d));
            clippingPart.Add(new Vector2D(bar.Disc.Thickness, d));
            clippingPart.Add(new Vector2D(0, d));
            clippingPart.ForEach(n => n.Translate(bar.Disc.StartPosition.Y, bar.Disc.StartPosition.Z));
            clippingParts.Add(clippingPart);
            clippingPart = new List<Vector2D>();
            d = bar.Nut.CornerWidth / 2d;
            clippingPart.Add(new Vector2D(0, -d));
            clippingPart.Add(new Vector2D(bar.Nut.Height, -d));
            clippingPart.Add(new Vector2D(bar.Nut.Height, d));
            clippingPart.Add(new Vector2D(0, d));
            clippingPart.ForEach(n => n.Translate(bar.Nut.StartPosition.Y, bar.Nut.StartPosition.Z));
            clippingParts.Add(clippingPart);
            PolygonFactory.CreatePolygonWithClipping(
                viewport,
                contours.First(),
                clippingParts)
                .ForEach(n =>
                {
                    (n as vp_PolygonWithColourGradient).ColourGradient = true;
                    part.Add(n);
                });
            var theOne = PolygonFactory.CreatePolygon(viewport, contours.Last()) as vp_PolygonWithColourGradient;
            theOne.ColourGradient = true;
            theOne.Color1 = Color.RoyalBlue;
            theOne.Color2 = Color.DeepSkyBlue;
            part.Add(theOne);
            var disc = DiscFactory.CreateDiscSideView(viewport, bar.Disc);
            var nut = NutsFactory.CreateNutSideView(viewport, bar.Nut);
            part.Add(disc);
            part.Add(nut);
            return part;
        }
    }
}
