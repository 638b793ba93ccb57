/*
 * Draws a tension bar in front, top and side views as vp_PartPicture objects. The front view shows
 * only the first disc and nut. The top and side views lay the straight bar parts end to end and
 * clip the first part's outline against rectangles for the protective box, the disc and both nuts.
 * They then draw the last part unclipped with a blue gradient and add the disc and nut drawings
 * from DiscFactory and NutsFactory. The two views differ only in plane: X/Y with the bar rotated
 * by 90 degrees, or Y/Z unrotated.
 */
using SellaVia.Math;
using SellaVia.ViewGraphic;
using HIT.Data.Graphic.Sc;
using System.Drawing;
using System.Linq;
using HIT.Contract.Sc;

namespace HIT.Graphic.Sc.Factories
{
    internal static class TensionBarFactory
    {
        /// <summary>
        /// Disc1 is added before Nut1, and no bar outline is drawn in this view.
        /// </summary>
        public static vp_PartPicture CreateTensionBarFrontView(vp_Viewport viewport, IScTensionBar bar, IScProtectiveBox box = null)
        {
            var picture = new vp_PartPicture(viewport);
            var disc1 = DiscFactory.CreateDiscFrontView(viewport, bar.Disc1);
            var nut1 = NutsFactory.CreateNutFrontView(viewport, bar.Nut1);

            picture.Add(disc1);
            picture.Add(nut1);

            return picture;
        }

        /// <summary>
        /// A box is required here despite the null default, since its Width and Depth are read;
        /// BarParts must contain at least one straight part or First() throws.
        /// </summary>
        public static vp_PartPicture CreateTensionBarTopView(vp_Viewport viewport, IScTensionBar bar, IScProtectiveBox box = null)
        {
            var picture = new vp_PartPicture(viewport);

            double length = 0;
            var outlines = new System.Collections.Generic.List<System.Collections.Generic.List<Vector2D>>();

            //bar
            foreach (var barPart in bar.BarParts.OfType<IScReinforcementBarPartStraight>())
            {
                var outline = ReinforcementFactory.GetContour(barPart);
                outline.ForEach(n =>
                {
                    n.Translate(length, 0);
                    n.Rotate(90);
                    n.Translate(bar.StartPosition.X, bar.StartPosition.Y);
                });
                length += barPart.Length;
                outlines.Add(outline);
            }

            //Cutout
            var cutouts = new System.Collections.Generic.List<System.Collections.Generic.List<Vector2D>>();

            //protective box (cutout)
            var subtrahend = new System.Collections.Generic.List<Vector2D>();
            subtrahend.Add(new Vector2D(0, 0));
            subtrahend.Add(new Vector2D(box.Width, 0));
            subtrahend.Add(new Vector2D(box.Width, box.Depth));
            subtrahend.Add(new Vector2D(0, box.Depth));
            cutouts.Add(subtrahend);

            //disc
            subtrahend = new System.Collections.Generic.List<Vector2D>();
            // The disc cutout is OuterDiameter wide, centered on the disc's X, and Thickness deep
            // from its Y.
            var offset = bar.Disc1.OuterDiameter / 2;
            subtrahend.Add(new Vector2D(-offset, 0));
            subtrahend.Add(new Vector2D(offset, 0));
            subtrahend.Add(new Vector2D(offset, bar.Disc1.Thickness));
            subtrahend.Add(new Vector2D(-offset, bar.Disc1.Thickness));
            subtrahend.ForEach(n => n.Translate(bar.Disc1.StartPosition.X, bar.Disc1.StartPosition.Y));
            cutouts.Add(subtrahend);

            //nut1
            subtrahend = new System.Collections.Generic.List<Vector2D>();
            // Nut cutouts use CornerWidth as width and Height as depth, placed like the disc.
            offset = bar.Nut1.CornerWidth / 2;
            subtrahend.Add(new Vector2D(-offset, 0));
            subtrahend.Add(new Vector2D(offset, 0));
            subtrahend.Add(new Vector2D(offset, bar.Nut1.Height));
            subtrahend.Add(new Vector2D(-offset, bar.Nut1.Height));
            subtrahend.ForEach(n => n.Translate(bar.Nut1.StartPosition.X, bar.Nut1.StartPosition.Y));
            cutouts.Add(subtrahend);

            //nut2
            subtrahend = new System.Collections.Generic.List<Vector2D>();
            offset = bar.Nut2.CornerWidth / 2;
            subtrahend.Add(new Vector2D(-offset, 0));
            subtrahend.Add(new Vector2D(offset, 0));
            subtrahend.Add(new Vector2D(offset, bar.Nut2.Height));
            subtrahend.Add(new Vector2D(-offset, bar.Nut2.Height));
            subtrahend.ForEach(n => n.Translate(bar.Nut2.StartPosition.X, bar.Nut2.StartPosition.Y));
            cutouts.Add(subtrahend);

            //clipping
            var objects = PolygonFactory.CreatePolygonWithClipping(viewport, outlines.First(), cutouts);
            
            //area
            objects.ForEach(n =>
            {
                ((vp_PolygonWithColourGradient)n).ColourGradient = true;
                picture.Add(n);
            });


            // With a single straight part, First and Last are the same outline, so it is drawn
            // both clipped and whole.
            var lastPart = PolygonFactory.CreatePolygon(viewport, outlines.Last()) as vp_PolygonWithColourGradient;
            lastPart.ColourGradient = true;
            lastPart.Color1 = Color.RoyalBlue;
            lastPart.Color2 = Color.DeepSkyBlue;
            picture.Add(lastPart);

            //hardware parts
            var disc1 = DiscFactory.CreateDiscTopView(viewport, bar.Disc1);
            var nut1 = NutsFactory.CreateNutTopView(viewport, bar.Nut1);
            var nut2 = NutsFactory.CreateNutTopView(viewport, bar.Nut2);

            picture.Add(disc1);
            picture.Add(nut1);
            picture.Add(nut2);

            return picture;
        }

        /// <summary>
        /// Follows the top view's steps in the Y/Z plane without rotation; a box is required here
        /// too, for its Depth and Height.
        /// </summary>
        public static vp_PartPicture CreateTensionBarSideView(vp_Viewport viewport, IScTensionBar bar, IScProtectiveBox box = null)
        {
            var picture = new vp_PartPicture(viewport);

            double length = 0;
            var outlines = new System.Collections.Generic.List<System.Collections.Generic.List<Vector2D>>();

            //bar
            foreach (var barPart in bar.BarParts.OfType<IScReinforcementBarPartStraight>())
            {
                // Contours are only shifted, so the bar runs horizontally from StartPosition.Y at
                // height StartPosition.Z.
                var outline = ReinforcementFactory.GetContour(barPart);
                outline.ForEach(n =>
                {
                    n.Translate(length, 0);
                    n.Translate(bar.StartPosition.Y, bar.StartPosition.Z);
                });
                length += barPart.Length;
                outlines.Add(outline);
            }

            //Cutout
            var cutouts = new System.Collections.Generic.List<System.Collections.Generic.List<Vector2D>>();

            //protective box (cutout)
            var subtrahend = new System.Collections.Generic.List<Vector2D>();
            subtrahend.Add(new Vector2D(0, 0));
            subtrahend.Add(new Vector2D(box.Depth, 0));
            subtrahend.Add(new Vector2D(box.Depth, box.Height));
            subtrahend.Add(new Vector2D(0, box.Height));
            cutouts.Add(subtrahend);

            //disc
            subtrahend = new System.Collections.Generic.List<Vector2D>();
            // Axes swap compared with the top view: Thickness runs horizontally and OuterDiameter
            // is centered vertically on the disc's Z.
            var offset = bar.Disc1.OuterDiameter / 2;
            subtrahend.Add(new Vector2D(0, -offset));
            subtrahend.Add(new Vector2D(bar.Disc1.Thickness, -offset));
            subtrahend.Add(new Vector2D(bar.Disc1.Thickness, offset));
            subtrahend.Add(new Vector2D(0, offset));
            subtrahend.ForEach(n => n.Translate(bar.Disc1.StartPosition.Y, bar.Disc1.StartPosition.Z));
            cutouts.Add(subtrahend);

            //nut1
            subtrahend = new System.Collections.Generic.List<Vector2D>();
            // Nut cutouts take Height horizontally and CornerWidth centered vertically on the
            // nut's Z.
            offset = bar.Nut1.CornerWidth / 2;
            subtrahend.Add(new Vector2D(0, -offset));
            subtrahend.Add(new Vector2D(bar.Nut1.Height, -offset));
            subtrahend.Add(new Vector2D(bar.Nut1.Height, offset));
            subtrahend.Add(new Vector2D(0, offset));
            subtrahend.ForEach(n => n.Translate(bar.Nut1.StartPosition.Y, bar.Nut1.StartPosition.Z));
            cutouts.Add(subtrahend);

            //nut2
            subtrahend = new System.Collections.Generic.List<Vector2D>();
            offset = bar.Nut2.CornerWidth / 2;
            subtrahend.Add(new Vector2D(0, -offset));
            subtrahend.Add(new Vector2D(bar.Nut2.Height, -offset));
            subtrahend.Add(new Vector2D(bar.Nut2.Height, offset));
            subtrahend.Add(new Vector2D(0, offset));
            subtrahend.ForEach(n => n.Translate(bar.Nut2.StartPosition.Y, bar.Nut2.StartPosition.Z));
            cutouts.Add(subtrahend);

            //clipping
            var objects = PolygonFactory.CreatePolygonWithClipping(viewport, outlines.First(), cutouts);
            objects.ForEach(n =>
            {
                ((vp_PolygonWithColourGradient)n).ColourGradient = true;
                picture.Add(n);
            });

            //area
            var lastPart = PolygonFactory.CreatePolygon(viewport, outlines.Last()) as vp_PolygonWithColourGradient;
            lastPart.ColourGradient = true;
            lastPart.Color1 = Color.RoyalBlue;
            lastPart.Color2 = Color.DeepSkyBlue;
            picture.Add(lastPart);


            //hardware parts
            var disc1 = DiscFactory.CreateDiscSideView(viewport, bar.Disc1);
            var nut1 = NutsFactory.CreateNutSideView(viewport, bar.Nut1);
            var nut2 = NutsFactory.CreateNutSideView(viewport, bar.Nut2);

            picture.Add(disc1);
            picture.Add(nut1);
            picture.Add(nut2);

            return picture;
        }
    }
}
