/*
 * Splits a segment p1–p2 into the pieces that lie inside, or outside, a closed polygon. Both
 * public splitters first compute the polygon's axis-aligned box with Bounds and test the segment
 * against it with Line.CohanSutherland. They then test each endpoint with PunktInnerhalbPolygon
 * and gather edge crossings with IntersectionLinePolygon, and pick a result from the endpoint
 * states and the crossing count. In the general case the crossings are sorted by distance from p1
 * and chained with the endpoints, and each consecutive piece is kept or dropped by whether its
 * midpoint lies inside the polygon. Results are lists of two-point lists, or null.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;

namespace SellaVia.Clipping
{
    /// <summary>
    /// Represents a polygon that intersects with lines in 2D space.
    /// </summary>
    public sealed class PolygonIntersectsLines
    {
        /// <summary>
        /// Die Klasse übernimmt die Gemeinsamen Bestandteile der Strecken, die innerhalb eines geschlossenen Polygons verlaufen.<br />
        /// Besonderheit: Sonderfälle bei denen Bestandteile der Linie aus dem Polygon raus und wieder rein gehen.<br />
        /// Diese Sonderwerte werden ignoriert, da bei Einhaltung einer minimalen Distancebedingung als Eilement ein Länge 0.00001 erforderlich ist.<br />
        /// </summary>
        public PolygonIntersectsLines()
        {
        }
        /// <summary>
        /// Calculates the bounds.
        /// </summary>
        public static RectangleF Bounds(List<PointF> polygon)
        {
            // A null or empty polygon gives the all-zero rectangle, which both callers treat as
            // "no polygon"; a polygon whose points all sit at the origin yields the same value.
            if (polygon == null || polygon.Count == 0)
                return new RectangleF();
            // Seeding min and max with the first vertex avoids infinities; for points
            // (1,5),(4,2),(3,7) the loop ends with min (1,2) and max (4,7), giving X=1, Y=2,
            // Width=3, Height=5.
            PointF min = new PointF(polygon[0].X, polygon[0].Y);
            PointF max = new PointF(polygon[0].X, polygon[0].Y);

            for (int i = 0; i < polygon.Count; i++)
            {
                min.X = System.Math.Min(min.X, polygon[i].X);
                min.Y = System.Math.Min(min.Y, polygon[i].Y);
                max.X = System.Math.Max(max.X, polygon[i].X);
                max.Y = System.Math.Max(max.Y, polygon[i].Y);
            }
            return new RectangleF(min.X, min.Y, max.X - min.X, max.Y - min.Y);
        }
        /// <summary>
        /// Gets the lines in side polygon.
        /// </summary>
        public static List<List<PointF>> GetLinesInSidePolygon(PointF p1, PointF p2, List<PointF> clippingPolygon)
        {
            RectangleF bounds = Bounds(clippingPolygon);
            if (bounds == new RectangleF())
                return null;

            // Copies are needed because CohanSutherland clips its ref arguments in place; only its
            // bool result is used here, so p1 and p2 stay unchanged.
            double cP1X = p1.X;
            double cP1Y = p1.Y;
            double cP2X = p2.X;
            double cP2Y = p2.Y;
            // The box is passed as xmin=X, ymin=Y, xmax=X+Width, ymax=Y+Height; a false result
            // means the segment misses the bounding box and so cannot enter the polygon.
            if (!Line.CohanSutherland(ref cP1X, ref cP1Y, ref cP2X, ref cP2Y, bounds.X, bounds.Y, bounds.X + bounds.Width, bounds.Y + bounds.Height))
            {
                // linie ausserhalb des Polygons
                return null;
            }

            bool p1InPolygon = SellaVia.Math.Geo.PunktInnerhalbPolygon(clippingPolygon, p1);
            bool p2InPolygon = SellaVia.Math.Geo.PunktInnerhalbPolygon(clippingPolygon, p2);

            List<PointF> intersectionPoints = IntersectionLinePolygon(p1, p2, clippingPolygon);
            SellaVia.Math.Geo.PolygonClearIdenticalPoints(intersectionPoints);
            // Both endpoints inside with at most one crossing is taken as the whole segment lying
            // inside.
            if (p1InPolygon && p2InPolygon && intersectionPoints.Count <= 1)
            {
                // complete line inside Polygon 
                return new List<List<PointF>> { new List<PointF> { p1, p2 } };
            }
            else if ((p1InPolygon || p2InPolygon) && intersectionPoints.Count == 1)
            {
                // ein Punkt innerhalb und einer ausserhalb
                if (p1InPolygon)
                {
                    // With p1 inside and one crossing, the inside piece runs from p1 to that
                    // crossing.
                    return new List<List<PointF>> { new List<PointF> { p1, intersectionPoints[0] } };
                }
                else
                {
                    return new List<List<PointF>> { new List<PointF> { intersectionPoints[0], p2 } };
                }
            }
            else if (p1InPolygon && !p2InPolygon && intersectionPoints.Count == 0)
            {
                // Line beginnt im Clipping-Polygon-interior und verläuft bis kurz vor dem Polygon-Rand
                return null;
            }
            else if (!p1InPolygon && p2InPolygon && intersectionPoints.Count == 0)
            {
                // One endpoint inside but no crossing found gives no inside piece.
                return null;
            }
            else if (!p1InPolygon && !p2InPolygon && (intersectionPoints.Count == 0 || intersectionPoints.Count == 1))
            {
                // Both endpoints outside with fewer than two crossings gives no inside piece.
                return null;
            }
            else
            {
                // line verläuft durch das Polygon und enthält mindestens 2 Intersectionpoints
                intersectionPoints = intersectionPoints.OrderBy(n => SellaVia.Math.Geo.Distance(p1, n)).ToList();
                // t places p1 relative to the two nearest crossings, measured on x, or on y if
                // they share x. Example: crossings (0,2),(4,2), p1 (-2,2) gives t = (-2-0)/(4-0) =
                // -0.5.
                double t = 0;
                double Divx = (intersectionPoints[1].X - intersectionPoints[0].X);
                double Divy = (intersectionPoints[1].Y - intersectionPoints[0].Y);
                if (Divx != 0)
                {
                    t = (p1.X - intersectionPoints[0].X) / (intersectionPoints[1].X - intersectionPoints[0].X);
                }
                else if (Divy != 0)
                {
                    t = (p1.Y - intersectionPoints[0].Y) / (intersectionPoints[1].Y - intersectionPoints[0].Y);
                }
                else
                {
                    // If the two nearest crossings share both coordinates, no direction can be
                    // derived and null is returned.
                    return null;
                }
                bool startPointInPolygon = false;
                // When t <= 0, p1 comes before the first crossing, so the chain starts at p1.
                // Otherwise the chain runs from p2 to p1. The crossings are sorted by their
                // distance from p1.
                if (t <= 0)
                {
                    // Endpunkt von Linie1 ist im Polygon
                    intersectionPoints.Insert(0, p1);
                    intersectionPoints.Add(p2);
                    startPointInPolygon = p1InPolygon;
                }
                else
                {
                    // Startpunkt von Linie1 ist im Polygon
                    intersectionPoints.Insert(0, p2);
                    intersectionPoints.Add(p1);
                    startPointInPolygon = p2InPolygon;
                }
                // Identical points are cleared again after the endpoints are added, so an endpoint
                // lying exactly on a crossing is not chained twice.
                SellaVia.Math.Geo.PolygonClearIdenticalPoints(intersectionPoints);
                List<List<PointF>> ListPrimLines = new List<List<PointF>>();
                for (int i = 0; i < intersectionPoints.Count - 1; i++)
                {
                    // Between two successive chain points the segment does not cross an edge, so
                    // the midpoint decides the whole piece. Example: square 0..4, segment
                    // (-2,2)–(6,2), chain (-2,2),(0,2),(4,2),(6,2); midpoints (-1,2) out, (2,2)
                    // in, (5,2) out, so only (0,2)–(4,2) is kept.
                    if (SellaVia.Math.Geo.PunktInnerhalbPolygon(clippingPolygon, SellaVia.Math.Geo.MidPoint(intersectionPoints[i], intersectionPoints[i + 1])))
                        ListPrimLines.Add(new List<PointF> { intersectionPoints[i], intersectionPoints[i + 1] });
                }

                // The list can be empty when no midpoint falls inside.
                return ListPrimLines;
            }
        }
        /// <summary>
        /// Intersections the line polygon.
        /// </summary>
        public static List<PointF> IntersectionLinePolygon(PointF p1, PointF p2, List<PointF> polygon)
        {
            // An empty polygon returns null rather than an empty list.
            if (polygon == null || polygon.Count == 0)
                return null;
            List<PointF> intersections = new List<PointF>();

            for (int i = 0; i < polygon.Count; i++)
            {
                //first or last vertex pair
                int j = (i + 1) % polygon.Count;
                // Each edge runs from vertex i to vertex j, with the last edge closing from the
                // final vertex back to the first; a null result from CutLines means that edge
                // gives no crossing.
                SellaVia.Math.PointD intersection = SellaVia.Math.Geo.CutLines(polygon[i].X, polygon[i].Y, polygon[j].X, polygon[j].Y, p1.X, p1.Y, p2.X, p2.Y, true, true);
                if (intersection != null)
                    intersections.Add(new PointF((float)intersection.X, (float)intersection.Y));
            }
            SellaVia.Math.Geo.PolygonClearIdenticalPoints(intersections);

            return intersections;
        }
        /// <summary>
        /// Gets the lines out side polygon.
        /// </summary>
        public static List<List<PointF>> GetLinesOutSidePolygon(PointF p1, PointF p2, List<PointF> clippingPolygon)
        {
            RectangleF bounds = Bounds(clippingPolygon);
            if (bounds == new RectangleF())
                return null;

            double cP1X = p1.X;
            double cP1Y = p1.Y;
            double cP2X = p2.X;
            double cP2Y = p2.Y;
            // A segment that misses the bounding box lies wholly outside and is returned unchanged
            // as one piece.
            if (!Line.CohanSutherland(ref cP1X, ref cP1Y, ref cP2X, ref cP2Y, bounds.X, bounds.Y, bounds.X + bounds.Width, bounds.Y + bounds.Height))
            {
                // Line komplett ausserhalb des Polygons
                return new List<List<PointF>> { new List<PointF> { p1, p2 } };
            }

            bool p1InPolygon = SellaVia.Math.Geo.PunktInnerhalbPolygon(clippingPolygon, p1);
            bool p2InPolygon = SellaVia.Math.Geo.PunktInnerhalbPolygon(clippingPolygon, p2);

            List<PointF> intersectionPoints = IntersectionLinePolygon(p1, p2, clippingPolygon);
            SellaVia.Math.Geo.PolygonClearIdenticalPoints(intersectionPoints);
            if (p1InPolygon && p2InPolygon)
            {
                if (intersectionPoints.Count == 0)
                {
                    // complete line inside polygon
                    return null;
                }
                else
                {
                    // both end points inside the polygon, but the line touches the polygon border
                    List<PointF> linePoints = intersectionPoints.OrderBy(n => SellaVia.Math.Geo.Distance(p1, n)).ToList();
                    // The chain is p1, the crossings by distance from p1, then p2; if every
                    // midpoint is inside there is nothing outside and null is returned, otherwise
                    // control falls through to the checks below.
                    linePoints.Insert(0, p1);
                    linePoints.Add(p2);
                    SellaVia.Math.Geo.PolygonClearIdenticalPoints(linePoints);
                    bool allLinesInside = true;
                    for (int i = 0; i < linePoints.Count - 1; i++)
                    {
                        if (!SellaVia.Math.Geo.PunktInnerhalbPolygon(clippingPolygon, SellaVia.Math.Geo.MidPoint(linePoints[i], linePoints[i + 1])))
                        {
                            allLinesInside = false;
                            break;
                        }
                    }
                    if (allLinesInside)
                        return null;
                }
            }
            // Also reached when both endpoints are inside but some piece was found outside with
            // one crossing; then p1InPolygon holds and the piece from the crossing to p2 is
            // returned.
            if ((p1InPolygon || p2InPolygon) && intersectionPoints.Count == 1)
            {
                // ein Punkt innerhalb und einer ausserhalb
                if (!p1InPolygon)
                {
                    // With p1 outside, the outside piece runs from p1 to the single crossing.
                    return new List<List<PointF>> { new List<PointF> { p1, intersectionPoints[0] } };
                }
                else
                {
                    return new List<List<PointF>> { new List<PointF> { intersectionPoints[0], p2 } };
                }
            }
            if (p1InPolygon && !p2InPolygon && intersectionPoints.Count == 0)
            {
                // One endpoint inside but no crossing found: the whole segment is returned as
                // outside.
                return new List<List<PointF>> { new List<PointF> { p1, p2 } };
            }
            if ((!p1InPolygon && p2InPolygon) && intersectionPoints.Count == 0)
            {
                return new List<List<PointF>> { new List<PointF> { p1, p2 } };
            }
            if (!p1InPolygon && !p2InPolygon && (intersectionPoints.Count == 0 || intersectionPoints.Count == 1))
            {
                // Both endpoints outside with fewer than two crossings: the whole segment is
                // returned as outside.
                return new List<List<PointF>> { new List<PointF> { p1, p2 } };
            }
            // line verläuft durch das Polygon und enthält mindestens 2 Intersectionpoints
            intersectionPoints = intersectionPoints.OrderBy(n => SellaVia.Math.Geo.Distance(p1, n)).ToList();
            // Same placement of p1 relative to the two nearest crossings as in
            // GetLinesInSidePolygon.
            double t = 0;
            double Divx = (intersectionPoints[1].X - intersectionPoints[0].X);
            double Divy = (intersectionPoints[1].Y - intersectionPoints[0].Y);
            if (Divx != 0)
            {
                t = (p1.X - intersectionPoints[0].X) / (intersectionPoints[1].X - intersectionPoints[0].X);
            }
            else if (Divy != 0)
            {
                t = (p1.Y - intersectionPoints[0].Y) / (intersectionPoints[1].Y - intersectionPoints[0].Y);
            }
            else
            {
                // Coinciding nearest crossings give null here too.
                return null;
            }
            bool startPointInPolygon = false;
            if (t <= 0)
            {
                // Endpunkt von Linie1 ist im Polygon
                intersectionPoints.Insert(0, p1);
                intersectionPoints.Add(p2);
                startPointInPolygon = p1InPolygon;
            }
            else
            {
                // Startpunkt von Linie1 ist im Polygon
                intersectionPoints.Insert(0, p2);
                intersectionPoints.Add(p1);
                startPointInPolygon = p2InPolygon;
            }
            SellaVia.Math.Geo.PolygonClearIdenticalPoints(intersectionPoints);
            List<List<PointF>> ListPrimLines = new List<List<PointF>>();
            for (int i = 0; i < intersectionPoints.Count - 1; i++)
            {
                // The midpoint test is inverted relative to GetLinesInSidePolygon; for the square
                // example above it keeps (-2,2)–(0,2) and (4,2)–(6,2).
                if (!SellaVia.Math.Geo.PunktInnerhalbPolygon(clippingPolygon, SellaVia.Math.Geo.MidPoint(intersectionPoints[i], intersectionPoints[i + 1])))
                    ListPrimLines.Add(new List<PointF> { intersectionPoints[i], intersectionPoints[i + 1] });
            }

            // Pieces are ordered along the chain, which starts at p1 when t <= 0 and at p2
            // otherwise.
            return ListPrimLines;
        }

    }
}
