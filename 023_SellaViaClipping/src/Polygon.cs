using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;

namespace SellaVia.Clipping
{
    /// <summary>
    /// Clips polygons against rectangular bounds in 2D space.
    /// </summary>
    public sealed class Polygon
    {
        /// <summary>
        /// Represents a rectangle edge.
        /// </summary>
        private enum RectangleEdge
        {
            /// <summary>
            /// Indicates the left.
            /// </summary>
            Left,
            /// <summary>
            /// Indicates the right.
            /// </summary>
            Right,
            /// <summary>
            /// Indicates the top.
            /// </summary>
            Top,
            /// <summary>
            /// Indicates the bottom.
            /// </summary>
            Bottom
        }
        /// <summary>
        /// Initializes a new instance of the Polygon class.
        /// </summary>
        private Polygon()
        {
        }
        /// <summary>
        /// Führt den Sutherland Hodgman Algorithmus auf dem Übergebenen Polygon/ der Polygonliste v aus,<br />
        /// und clippt dieses an den Grenzen des Übergebenen Cliprechtecks bounds.<br />
        /// Der Sutherland-Algorithmus kann nicht bei einem konkaven Polygon angewendet werden.<br />
        /// </summary>
        public static List<PointF> SutherlandHodgman(RectangleF bounds, List<PointF> v)
        {
            // The passes run left, right, top, bottom, each one clipping the output of the
            // previous pass. An empty input stays empty, and v must not be null.
            List<PointF> v1 = SutherlandHodgmanOneAxis(bounds, RectangleEdge.Left, v);
            List<PointF> v2 = SutherlandHodgmanOneAxis(bounds, RectangleEdge.Right, v1);
            List<PointF> v3 = SutherlandHodgmanOneAxis(bounds, RectangleEdge.Top, v2);

            return SutherlandHodgmanOneAxis(bounds, RectangleEdge.Bottom, v3);
        }
        /// <summary>
        /// Sutherland hodgman one axis.
        /// </summary>
        private static List<PointF> SutherlandHodgmanOneAxis(RectangleF bounds, RectangleEdge edge, List<PointF> v)
        {
            if (v.Count == 0)
            {
                return new List<PointF>();
            }
            else
            {
                List<PointF> v1 = new List<PointF>();

                // Starting from the last vertex means the closing edge (last to first) is clipped
                // as well.
                PointF previousPoint = v[v.Count - 1];

                for (int i = 0; i < v.Count; i++)
                {
                    PointF currentPoint = v[i];

                    bool currentPointInside = IsInside(bounds, edge, currentPoint);
                    bool previousPointInside = IsInside(bounds, edge, previousPoint);
                    // Four cases: in to in adds the current point, in to out adds only the
                    // crossing, out to out adds nothing, and out to in adds the crossing and then
                    // the current point.
                    if (previousPointInside && currentPointInside)
                    {
                        v1.Add(currentPoint);
                    }
                    else if (previousPointInside && !currentPointInside)
                    {
                        // One point is inside and the other is not, so they differ on this edge's
                        // axis. That keeps the divisor in LineIntercept non-zero and its exception
                        // unreached.
                        v1.Add(LineIntercept(bounds, edge, previousPoint, currentPoint));
                    }
                    else if (!previousPointInside && !currentPointInside)
                    {
                        // both points outside Bounds
                    }
                    else if (!previousPointInside && currentPointInside)
                    {
                        v1.Add(LineIntercept(bounds, edge, previousPoint, currentPoint));
                        v1.Add(currentPoint);
                    }
                    previousPoint = currentPoint;
                }

                return v1;
            }
        }
        /// <summary>
        /// Determines whether the specified edge is inside.
        /// </summary>
        private static bool IsInside(RectangleF bounds, RectangleEdge edge, PointF p)
        {
            // Left and top are inclusive, while right and bottom are exclusive. With bounds
            // (0,0,10,10), x = 0 is inside but x = 10 is outside. Top is the smaller Y.
            switch (edge)
            {
                case RectangleEdge.Left:
                    return !(p.X < bounds.Left);
                case RectangleEdge.Right:
                    return !(p.X >= bounds.Right);
                case RectangleEdge.Top:
                    return !(p.Y < bounds.Top);
                case RectangleEdge.Bottom:
                    return !(p.Y >= bounds.Bottom);
                default:
                    // This is reached only by an integer cast to RectangleEdge outside the four
                    // names.
                    throw new InvalidEnumArgumentException("edge");
            }
        }
        /// <summary>
        /// Lines the intercept.
        /// </summary>
        private static Point LineIntercept(Rectangle bounds, RectangleEdge edge, Point a, Point b)
        {
            Point p;
            // Equal points are returned as they are, which also avoids dividing by zero.
            if (a == b)
                p = a;
            else
            {
                switch (edge)
                {
                    case RectangleEdge.Bottom:
                        if (b.Y == a.Y)
                            throw new ArgumentException("no intercept found");
                        // Integer division truncates. For a (0,0), b (3,10) and Bottom 5, x =
                        // 3*5/10 = 1 rather than 1.5.
                        p = new Point(a.X + ((b.X - a.X) * (bounds.Bottom - a.Y)) / (b.Y - a.Y), bounds.Bottom);
                        break;
                    case RectangleEdge.Left:
                        if (b.X == a.X)
                            throw new ArgumentException("no intercept found");
                        p = new Point(bounds.Left, a.Y + ((b.Y - a.Y) * (bounds.Left - a.X)) / (b.X - a.X));
                        break;
                    case RectangleEdge.Right:
                        if (b.X == a.X)
                            throw new ArgumentException("no intercept found");
                        p = new Point(bounds.Right, a.Y + ((b.Y - a.Y) * (bounds.Right - a.X)) / (b.X - a.X));
                        break;
                    case RectangleEdge.Top:
                        if (b.Y == a.Y)
                            throw new ArgumentException("no intercept found");
                        p = new Point(a.X + ((b.X - a.X) * (bounds.Top - a.Y)) / (b.Y - a.Y), bounds.Top);
                        break;
                    default:
                        throw new ArgumentException("no intercept found");

                }
            }
            return p;
        }
        /// <summary>
        /// Lines the intercept.
        /// </summary>
        private static PointF LineIntercept(RectangleF bounds, RectangleEdge edge, PointF a, PointF b)
        {
            PointF p;
            if (a == b)
                p = a;
            else
            {
                switch (edge)
                {
                    case RectangleEdge.Bottom:
                        if (b.Y == a.Y)
                            throw new ArgumentException("no intercept found");
                        // Example: a (0,0), b (4,8) and Bottom 6 give x = 4*6/8 = 3, so the result
                        // is (3,6).
                        p = new PointF(a.X + ((b.X - a.X) * (bounds.Bottom - a.Y)) / (b.Y - a.Y), bounds.Bottom);
                        break;
                    case RectangleEdge.Left:
                        if (b.X == a.X)
                            throw new ArgumentException("no intercept found");
                        p = new PointF(bounds.Left, a.Y + ((b.Y - a.Y) * (bounds.Left - a.X)) / (b.X - a.X));
                        break;
                    case RectangleEdge.Right:
                        if (b.X == a.X)
                            throw new ArgumentException("no intercept found");
                        p = new PointF(bounds.Right, a.Y + ((b.Y - a.Y) * (bounds.Right - a.X)) / (b.X - a.X));
                        break;
                    case RectangleEdge.Top:
                        if (b.Y == a.Y)
                            throw new ArgumentException("no intercept found");
                        p = new PointF(a.X + ((b.X - a.X) * (bounds.Top - a.Y)) / (b.Y - a.Y), bounds.Top);
                        break;
                    default:
                        throw new ArgumentException("no intercept found");

                }
            }
            return p;
        }
        /// <summary>
        /// Methode prüft, ob dieLinie nur die das Clippingrechteck verläuft oder aber die im CLip liegt.<br />
        /// - a) nur Clippingline = True<br />
        /// - b) Linie im Clipping & im eigentlichen Vericesbereich = False<br />
        /// Die Quelllines ist das Eingangspolygon des Clipping's (Überprüfung von innerhalb)<br />
        /// d.h. P1 & P2 liegen auf dem Clippingbereich oder im Bereich des eigentneln Polygons.<br />
        /// </summary>
        /// <returns>
        /// True wenn Punkte zwischen Clippingbounds verläuft, aber nicht im eigentlichen Polygon selbst
        /// </returns>
        public static bool IsIntersectionLine(PointF p1, PointF p2, RectangleF clippingBounds, List<PointF> originalPolygon)
        {
            // Points within 0.0001 of a side count as lying on it.
            double dMinDistance = 0.0001;
            // überprüfen, ob die Punkte innerhalb der Clippingbounds liegen
            bool pointOnBound = false;
            // The corners are listed in ring order: (X,Y), (Right,Y), (Right,Bottom), (X,Bottom).
            PointF[] pts = new PointF[4];
            pts[0].X = clippingBounds.X;
            pts[0].Y = clippingBounds.Y;
            pts[1].X = clippingBounds.X + clippingBounds.Width;
            pts[1].Y = pts[0].Y;
            pts[2].X = clippingBounds.X + clippingBounds.Width;
            pts[2].Y = clippingBounds.Y + clippingBounds.Height;
            pts[3].X = pts[0].X;
            pts[3].Y = pts[2].Y;
            for (int i = 0; i < 4; i++)
            {
                int k = (i + 1) % 4;
                // finde die beiden Bounds-Punkte, welche die Distance zu p1 & p2 minimieren
                if (SellaVia.Math.Geo.MinDistancePointfromLine(p1, pts[i], pts[k]) <= dMinDistance
                    && SellaVia.Math.Geo.MinDistancePointfromLine(p2, pts[i], pts[k]) <= dMinDistance)
                {
                    // Both endpoints must lie near the same side. Ends on two different sides do
                    // not count.
                    pointOnBound = true;
                    break;
                }
            }
            if (!pointOnBound)
                return false;

            // überprüfen, ob die Linie im Clipping liegt aber selbst nicht im eigentlichen Polygoninterior verläuft
            for (int i = 0; i < originalPolygon.Count; i++)
            {
                // If both ends lie near one edge of the source polygon, the line is part of that
                // polygon and not a clipping edge.
                int k = (i + 1) % originalPolygon.Count;
                if (SellaVia.Math.Geo.MinDistancePointfromLine(p1, originalPolygon[i], originalPolygon[k]) <= dMinDistance
                    && SellaVia.Math.Geo.MinDistancePointfromLine(p2, originalPolygon[i], originalPolygon[k]) <= dMinDistance)
                {
                    // die Linie liegt ganz im eigentlichen Polygon
                    return false;
                }
            }
            // Punkte liegen auf der Clippingbounds aber nicht perfekt (ausreichend) auf dem aktuellen Polygon
            return true;
        }
        /// <summary>
        /// Hodgman Fillpolygone erstellt keine sauber getrennten Polygone, sondern verbindet gemeinsame Punkte zwischen zwei<br />
        /// Teilpolygonen um Liniensaum durch. Dies wird unterbunden indem Punkplatz 0 des ersten Polygons mit Punktplatz0 des<br />
        /// Letzten Polygons {v[0],v[n]} verglichen wird. Ist der Abstand 0, so wird Punktplatz0 im 1. Polygon übernommen und<br />
        /// der letzte der Punktliste des Polygons nach 0 verworfen. Falls zwischen zwei Punkten von verschiedenen Polygonen (auf<br />
        /// einem Clipbound-Band) ein zusätzlicher Punkt vorkommt, wird dieser zur Kontrolle an 0 verschoben. {v[2],v[24]} ->{v[0],V[24]}.<br />
        /// Aus diesem Grund wird versucht, die Polygone etwas abzudünnen, respektive den gemeinsamen Polygontail zu entfernen,<br />
        /// womit die Punkt- und Sammelroutinen in gemeinsamen Punkten aufstetzen kann.<br />
        /// Algorithmus Test ob Punkt auf Line : Sinnvoll ists auch, wenn Punktplatz v[3] auf Linie v[3]->v[1] läge -> v[1] verwefen ->v[1]=v[3]<br />
        /// </summary>
        public static List<List<PointF>> SutherlandHodgmanPolygons(RectangleF bounds, List<PointF> v)
        {
            // This value is compared against polygon area, not against a distance.
            double dMinDistance = 0.001;
            List<List<PointF>> Polygons = new List<List<PointF>>();
            List<PointF> ClipsPoints = SutherlandHodgman(bounds, v);

            // The clipped ring is always the first entry. If CheckPointsOfOtherLines inserts
            // nothing into it, the ring is returned unsplit.
            Polygons.Add(ClipsPoints);
            if (!CheckPointsOfOtherLines(ClipsPoints))
                return Polygons;
            // Prüfung, ob zwei Polygone direkt an einen Punkt aufstetzen => das kombinierende Polygon wird aufgeteilt
            int index1 = 0;
            int index2 = 0;
            bool splittPointArrays = false;
            do
            {
                splittPointArrays = false;
                // The scan restarts after every split because Polygons has changed. It stops once
                // no polygon has two points within 0.001 of each other.
                for (int j = 0; j < Polygons.Count; j++)
                {
                    if (findEqualPoints(Polygons[j], out index1, out index2))
                    {
                        List<PointF> v1 = null;
                        List<PointF> v2 = null;
                        SplittPointArray(Polygons[j], index1, index2, out v1, out v2);
                        Polygons.Remove(Polygons[j]);
                        // Polygone kleinerer 3 Linien oder einer extremen Grösse werden nicht berücksichtigt.
                        if (System.Math.Abs(SellaVia.Math.Geo.GetPolygonArea(v1)) > dMinDistance)
                            Polygons.Add(v1);
                        if (System.Math.Abs(SellaVia.Math.Geo.GetPolygonArea(v2)) > dMinDistance)
                            Polygons.Add(v2);
                        // Both pieces have fewer points than the polygon they came from, so
                        // repeated splitting terminates.
                        splittPointArrays = true;
                        break;
                    }
                }

            } while (splittPointArrays);

            return Polygons;
        }
        /// <summary>
        /// Determines whether specified array contains equal points.
        /// </summary>
        private static bool findEqualPoints(List<PointF> v, out int p1Index, out int p2Index)
        {
            double dMinDistance = 0.001;
            p1Index = -1;
            p2Index = -1;
            for (int i = 0; i < v.Count; i++)
            {
                // Since j starts after i, p1Index is always smaller than p2Index. The first near
                // pair in scan order wins.
                for (int j = i + 1; j < v.Count; j++)
                {
                    if (SellaVia.Math.Geo.Distance(v[i].X, v[i].Y, v[j].X, v[j].Y) <= dMinDistance)
                    {
                        p1Index = i;
                        p2Index = j;
                        return true;
                    }
                }
            }
            return false;
        }
        /// <summary>
        /// Splitts the point array.
        /// </summary>
        private static bool SplittPointArray(List<PointF> v, int p1Index, int p2Index, out List<PointF> v1, out List<PointF> v2)
        {
            // Example: for [A,B,C,B2,D] with B near B2 at 1 and 3, v1 = [A,B,D] and v2 = [B,C].
            // v[index1] goes into neither piece.
            v1 = new List<PointF>();
            v2 = new List<PointF>();
            int idx0 = System.Math.Min(p1Index, p2Index);
            int index1 = System.Math.Max(p1Index, p2Index);
            for (int i = 0; i <= idx0; i++)
            {
                v1.Add(v[i]);
            }
            for (int i = index1 + 1; i < v.Count; i++)
            {
                v1.Add(v[i]);
            }
            for (int i = idx0; i < index1; i++)
            {
                v2.Add(v[i]);
            }
            return true;
        }
        /// <summary>
        /// Die Clippingroutine errechnet innerhalb eines Polygon Punkte, die direkt auf einer anderen Linie liegen.<br />
        /// Die dientdazu, die Polygone zusammen zu benenen (zu verheften). Mit dem Zuodnen eines Punktes an die 2.Linie<br />
        /// muss aber auch der Einstiegspunkt des 2. Linepolygon's evtl.an den Austiegppunt des 1.Polygon's angeklebt werden.<br />
        /// Diese Methode sucht diese Punkte und dupliziert diese, wenn zu offenen resultierenden Polygonen führt.<br />
        /// Entscheidend dabei der Distancefaktor ( == Punkt liegt auf einer anderen Linie exakt oder mit hoher Buchkapazität)<br />
        /// </summary>
        private static bool CheckPointsOfOtherLines(List<PointF> v)
        {
            double dMinDistance = 0.0001;
            bool bCheckPoints = false;
            bool bPointInserted = false;
            do
            {
                bCheckPoints = false;
                // Every vertex is tested against every edge j to j1, including the closing edge.
                for (int i = 0; i < v.Count; i++)
                {
                    for (int j = 0; j < v.Count; j++)
                    {
                        int j1 = (j + 1) % v.Count;
                        // Edges that end at vertex i are skipped, because i trivially lies on
                        // them.
                        if (j != i && j1 != i)
                        {
                            if (SellaVia.Math.Geo.IsPointOfLine(v[j].X, v[j].Y, v[j1].X, v[j1].Y, v[i].X, v[i].Y, dMinDistance))
                            {
                                // zur Sicherheit noch einmal die Distanzen berechnen: eigentlich sollten eines Der Distanzen 0 sein.
                                if (SellaVia.Math.Geo.Distance(v[i].X, v[i].Y, v[j].X, v[j].Y) > dMinDistance
                                    && SellaVia.Math.Geo.Distance(v[i].X, v[i].Y, v[j1].X, v[j1].Y) > dMinDistance)
                                {
                                    // A copy of v[i] is inserted between j and j1, so the ring
                                    // meets itself at a duplicated point that findEqualPoints
                                    // later splits on. Insert at 0 still sits between last and
                                    // first in the ring.
                                    v.Insert(j1, new PointF(v[i].X, v[i].Y));
                                    bPointInserted = true;
                                }
                            }
                        }
                    }
                }
            } while (bCheckPoints);
            // This returns true if any point was inserted, which is what tells the caller that
            // splitting may be needed.
            return bPointInserted;
        }

    }
}
