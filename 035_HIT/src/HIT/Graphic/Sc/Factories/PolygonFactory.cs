/*
 * Turns point lists into vp_PolygonWithColourGradient shapes tied to a viewport, and cuts shapes
 * out of an outline by polygon difference through the GPC clipping wrapper. Both clipping
 * overloads convert Vector2D points to single-precision PointF. They then reverse the point order
 * of each resulting contour, can shift its start by one point, and pass it to the PointF overload
 * of CreatePolygon. One overload subtracts a single clipping polygon; the other subtracts a list
 * of them in turn.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;
using SellaVia.Clipping.Gpc;
using SellaVia.Clipping.Gpc.Wrapper;
using SellaVia.Math;
using SellaVia.ViewGraphic;
using Geo = SellaVia.Math.Geo;

namespace HIT.Graphic.Sc.Factories
{
    internal static class PolygonFactory
    {
        /// <summary>
        /// The point count is fixed first, then points are copied in order. i starts at −1 because
        /// it is incremented before each SetPoint, so the first point lands at index 0.
        /// </summary>
        public static vp_Polygon CreatePolygon(vp_Viewport viewport, List<Vector2D> vectorPolygon)
        {
            var polygon = new vp_PolygonWithColourGradient();
            polygon.Viewport = viewport;
            polygon.CreatePoints(vectorPolygon.Count());
            var i = -1;
            foreach (var point in vectorPolygon)
            {
                i++;
                polygon.SetPoint(i, point.X, point.Y);
            }

            return polygon;
        }

        /// <summary>
        /// Same copying as the Vector2D overload, taking the PointF contours that the clipping
        /// methods produce.
        /// </summary>
        public static vp_Polygon CreatePolygon(vp_Viewport viewport, PointF[] vectorPolygon)
        {
            var polygon = new vp_PolygonWithColourGradient();

            polygon.Viewport = viewport;
            polygon.CreatePoints(vectorPolygon.Count());
            var i = -1;
            foreach (var point in vectorPolygon)
            {
                i++;
                polygon.SetPoint(i, point.X, point.Y);
            }

            return polygon;
        }


        /// <summary>
        /// 创建Clip多边形
        /// </summary>
        /// <param name="vectorPolygon"></param>
        /// <param name="clippingPolygon"></param>
        /// <returns></returns>
        public static List<vp_Polygon> CreatePolygonWithClipping(vp_Viewport viewport,List< Vector2D> vectorPolygon,List<Vector2D> clippingPolygon, bool moveOnePoint = false)
        {
            var polygons = new List<vp_Polygon>();

            var clippingProvider = new ClippingProvider();

            // Coordinates are narrowed to float here, so they are rounded to single precision
            // before clipping.
            var polygon = vectorPolygon.Select(n => new PointF((float)n.X, (float)n.Y)).ToArray();
            var clippingPolygon1 = clippingPolygon.Select(n => new PointF((float)n.X, (float)n.Y)).ToArray();
            // Difference keeps the parts of the outline outside clippingPolygon. One outline can
            // come back as several contours, or as none if it is fully covered, which yields an
            // empty list.
            foreach (var clippedPolygon in clippingProvider.Clip(polygon,
                clippingPolygon1, GpcOperation.Difference))
            {
                // Contours with fewer than two points are dropped; this overload makes no area
                // check.
                if (clippedPolygon.GetLength(0) >= 2)
                {
                    // Reverse flips the winding order of the contour returned by the clipper.
                    var polys = clippedPolygon.Reverse().ToArray();

                    // With moveOnePoint, the first point moves to the end: Add duplicates it, then
                    // Remove drops its first occurrence at index 0. Example: [p0, p1, p2] becomes
                    // [p1, p2, p0].
                    if (moveOnePoint)
                    {
                        var rotated = clippedPolygon.Reverse().ToList();
                        rotated.Add(rotated.First());

                        rotated.Remove(rotated.First());
                        polys = rotated.ToArray();
                    }

                    vp_Polygon newPolygon = CreatePolygon(viewport, polys);
                    polygons.Add(newPolygon);
                }
            }

            return polygons;
        }

        /// <summary>
        /// 创建Clip多边形
        /// </summary>
        /// <param name="vectorPolygon"></param>
        /// <param name="clippingPolygon"></param>
        /// <returns></returns>
        public static List<vp_Polygon> CreatePolygonWithClipping(vp_Viewport viewport, List<Vector2D> vectorPolygon, List<List<Vector2D>> clippingPolygons, bool moveOnePoint = false)
        {
            var polygons = new List<vp_Polygon>();

            var clippingProvider = new ClippingProvider();

            var polygon = vectorPolygon.Select(n => new PointF((float)n.X, (float)n.Y)).ToArray();
            var polygonList = new List<PointF[]>() { polygon };

            // Each clipping polygon is subtracted from every piece left by the earlier ones, so
            // pieces can multiply. With an empty clippingPolygons list, the original outline
            // passes through unchanged apart from the reversal below.
            foreach (var clippingPolygon in clippingPolygons)
            {
                var clippingPolygon1 = clippingPolygon.Select(n => new PointF((float)n.X, (float)n.Y)).ToArray();

                var clippedPolygonList = new List<PointF[]>();

                foreach (var position in polygonList)
                {
                    var newClippedPolygonList = clippingProvider.Clip(position,
                        clippingPolygon1, GpcOperation.Difference);
                    clippedPolygonList.AddRange(newClippedPolygonList);
                }

                polygonList = clippedPolygonList;
            }

            foreach (var clippedPolygon in polygonList)
            {
                var polys = clippedPolygon.Reverse().ToArray();

                // Besides the point-count check, contours whose absolute area is below 0.001 are
                // skipped, so near-zero pieces produce no polygon.
                if (clippedPolygon.GetLength(0) >= 2 && Math.Abs(Geo.GetPolygonArea(polys)) >= 0.001)
                {
                    if (moveOnePoint)
                    {
                        var rotated = clippedPolygon.Reverse().ToList();
                        rotated.Add(rotated.First());

                        rotated.Remove(rotated.First());
                        polys = rotated.ToArray();
                    }

                    vp_Polygon newPolygon = CreatePolygon(viewport, polys);
                    polygons.Add(newPolygon);
                }
            }

            return polygons;
        }
    }
}
