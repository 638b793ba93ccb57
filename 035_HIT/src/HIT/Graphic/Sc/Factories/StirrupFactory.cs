/*
 * Builds top and side view polygons for a stirrup bar from the shared reinforcement outline. The
 * top view is a rectangle one diameter wide and as long as the outline's full X extent, placed at
 * the stirrup's start X and Y. The side view takes the unclipped shear bar side view and moves its
 * bounding-box corner to the start Y and Z.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using SellaVia.ViewGraphic;

using HIT.Data.Graphic.Sc;
using HIT.Contract.Sc;

namespace HIT.Graphic.Sc.Factories
{
    internal static class StirrupFactory
    {
        #region Methods


        public static vp_Polygon CreateStirrupBarTopView(vp_Viewport viewport, IScStirrupBar stirrup)
        {
            List<SellaVia.Math.Vector2D> points = ReinforcementFactory.GetContour(stirrup);

            // Unlike the shear bar top view, nothing is subtracted from the X extent.
            double ex = points.Max(n => n.X) - points.Min(n => n.X);
            double rad = stirrup.BarParts.First().Diameter / 2;
            vp_PolygonWithColourGradient ret = new vp_PolygonWithColourGradient();
            ret.Viewport = viewport;
            ret.ColourGradient = true;
            ret.CreatePoints(4);
            ret.SetPoint(0, rad, 0);
            ret.SetPoint(1, rad, ex);
            ret.SetPoint(2, -rad, ex);
            ret.SetPoint(3, -rad, 0);
            ret.Move(stirrup.StartPosition.X, stirrup.StartPosition.Y);

            return ret;
        }

        public static vp_Polygon CreateStirrupBarSideView(vp_Viewport viewport, IScStirrupBar stirrup)
        {
            vp_Polygon ret = ShearReinforcementFactory.CreateShearReinforcementBarSideView(viewport, stirrup);

            // Subtracting the bounds origin first makes the final placement independent of where
            // the outline was built.
            ret.Move(-ret.Bounds.X + stirrup.StartPosition.Y, -ret.Bounds.Y + stirrup.StartPosition.Z);

            return ret;
        }

        #endregion

    }
}
