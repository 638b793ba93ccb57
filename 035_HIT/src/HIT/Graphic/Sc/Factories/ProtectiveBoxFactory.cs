/*
 * Creates the protective box outline for front, side and top view as a light yellow vp_Rectangle.
 * Each view picks two of the box's width, height and depth.
 */
using SellaVia.ViewGraphic;
using HIT.Data.Graphic.Sc;
using System.Drawing;
using HIT.Contract.Sc;

namespace HIT.Graphic.Sc.Factories
{
    internal static class ProtectiveBoxFactory
    {
        public static vp_Polygon CreateProtectiveBoxFrontView(
            vp_Viewport viewport,
            IScProtectiveBox data)
        {
            // SetValueC gets origin 0,0 and the view's two extents. The clipping rectangles in the
            // anchor and bar factories use the same origin.
            var rectangle = new vp_Rectangle();
            rectangle.Viewport = viewport;
            rectangle.SetValueC(0, 0, data.Width, data.Height);
            rectangle.FillColor = Color.LightYellow;
            return rectangle;
        }

        public static vp_Polygon CreateProtectiveBoxSideView(
            vp_Viewport viewport,
            IScProtectiveBox data)
        {
            var rectangle = new vp_Rectangle();
            rectangle.Viewport = viewport;
            rectangle.SetValueC(0, 0, data.Depth, data.Height);
            rectangle.FillColor = Color.LightYellow;
            return rectangle;
        }

        public static vp_Polygon CreateProtectiveBoxTopView(
            vp_Viewport viewport,
            IScProtectiveBox data)
        {
            var rectangle = new vp_Rectangle();
            rectangle.Viewport = viewport;
            rectangle.SetValueC(0, 0, data.Width, data.Depth);
            rectangle.FillColor = Color.LightYellow;
            return rectangle;
        }
    }
}
