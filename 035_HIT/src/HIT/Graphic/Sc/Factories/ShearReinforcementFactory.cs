/*
 * Builds viewport polygons for a shear reinforcement bar from the outline that
 * ReinforcementFactory.GetContour produces, optionally clipped to a protective box. The top view
 * keeps only the outline's extent and draws a rectangle one diameter wide, anchored at the bar's
 * start position. The side view draws the outline itself. Both set ColourGradient on the result,
 * which requires PolygonFactory to return a vp_PolygonWithColourGradient; otherwise the cast
 * throws.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using SellaVia.ViewGraphic;
using SellaVia.Math;

using HIT.Data.Graphic.Sc;
using HIT.Contract.Sc;

namespace HIT.Graphic.Sc.Factories
{
    internal static class ShearReinforcementFactory
    {
        #region Methodss

        public static vp_Polygon CreateShearReinforcementBarTopView(vp_Viewport viewport, IScReinforcementBar bar, IScProtectiveBox box = null)
        {
            List<Vector2D> points = ReinforcementFactory.GetContour(bar);

            double line = Math.Abs(points.First().X - points.Last().X) / 2;
            double ex = points.Max(n => n.X) - points.Min(n => n.X) - line;
            double rad = bar.BarParts.First().Diameter / 2;
            points.Clear();
            // Rectangle from -rad to rad across and from 0 to ex along Y, then moved to the start
            // position's X and Y.
            points.Add(new Vector2D(rad, 0));
            points.Add(new Vector2D(rad, ex));
            points.Add(new Vector2D(-rad, ex));
            points.Add(new Vector2D(-rad, 0));
            points.ForEach(n => n.Translate(bar.StartPosition.X, bar.StartPosition.Y));
            if (box == null)
            {
                vp_Polygon ret = PolygonFactory.CreatePolygon(viewport, points);
                ((vp_PolygonWithColourGradient)ret).ColourGradient = true;
                return ret;
            }

            else
            {
                // The clip region spans Width by Depth from the origin. Only the first polygon of
                // the clipping result is used.
                List<Vector2D> boxPoints = new List<Vector2D>();
                boxPoints.Add(new Vector2D(0, 0));
                boxPoints.Add(new Vector2D(box.Width, 0));
                boxPoints.Add(new Vector2D(box.Width, box.Depth));
                boxPoints.Add(new Vector2D(0, box.Depth));
                vp_Polygon ret = PolygonFactory.CreatePolygonWithClipping(viewport, points, boxPoints, true)[0];
                ((vp_PolygonWithColourGradient)ret).ColourGradient = true;
                return ret;
            }
        }

        public static vp_Polygon CreateShearReinforcementBarSideView(vp_Viewport viewport, IScReinforcementBar bar, IScProtectiveBox box = null)
        {
            List<Vector2D> points = ReinforcementFactory.GetContour(bar);

            if (box == null)
            {
                vp_Polygon ret = PolygonFactory.CreatePolygon(viewport, points);
                ((vp_PolygonWithColourGradient)ret).ColourGradient = true;
                return ret;
            }
            else
            {
                // Only shear bars are shifted by the fixed (24, 30) before clipping; other bar
                // types are clipped where their outline lies.
                if (bar is IScShearReinforcementBar)
                {
                    points.ForEach(n => n.Translate(24, 30));
                }
                // The side view clips to Depth by Height rather than Width by Depth.
                List<Vector2D> boxPoints = new List<Vector2D>();
                boxPoints.Add(new Vector2D(0, 0));
                boxPoints.Add(new Vector2D(box.Depth, 0));
                boxPoints.Add(new Vector2D(box.Depth, box.Height));
                boxPoints.Add(new Vector2D(0, box.Height));
                vp_Polygon ret = PolygonFactory.CreatePolygonWithClipping(viewport, points, boxPoints, false)[0];
                ((vp_PolygonWithColourGradient)ret).ColourGradient = true;
                return ret;
            }
        }

        #endregion
    }
}
