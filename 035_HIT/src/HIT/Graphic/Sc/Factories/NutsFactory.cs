/*
 * Builds three drawings of a hexagon nut from IScNut dimensions: across-flats WrenchSize,
 * CornerWidth, Height and hole Size. Each drawing is a vp_PartPicture of polygons, lines, arcs and
 * circles tied to the given viewport. Every view first takes the corner-to-corner span as the
 * larger of CornerWidth and 2·WrenchSize/√3, which is the corner distance of a regular hexagon
 * with that across-flats width. Shapes are laid out around a local origin, and the whole picture
 * is then moved by two StartPosition coordinates: X,Y for the top view, Y,Z for the side view, X,Z
 * for the front view. The side view uses GetPolygonArea to size its outer arcs.
 */
using SellaVia.Math;
using SellaVia.ViewGraphic;
using HIT.Data.Graphic.Sc;
using System;
using System.Drawing;
using HIT.Contract.Sc;

namespace HIT.Graphic.Sc.Factories
{
    internal static class NutsFactory
    {
        /// <summary>
        /// 螺母顶视图
        /// </summary>
        /// <param name="viewport"></param>
        /// <param name="nut"></param>
        /// <returns></returns>
        public static vp_PartPicture CreateNutTopView(vp_Viewport viewport, IScNut nut)
        {
            var result = new vp_PartPicture(viewport);

            // Example: WrenchSize 10 gives 2·10/√3 ≈ 11.55, which is used unless CornerWidth is
            // larger.
            double r = Math.Max(nut.CornerWidth, 2 * nut.WrenchSize / Math.Sqrt(3));
            double a = nut.WrenchSize;
            double h = nut.Height;

            var vp_Nut = new vp_Rectangle();
            result.Add(vp_Nut);
            // Dim gray body a wide and h tall; the line after it marks x = 0 over the full height.
            vp_Nut.SetValueC(-a / 2, 0, a, h);
            vp_Nut.FillColor = Color.DimGray;

            var vp_Line = new vp_Line();
            result.Add(vp_Line);
            vp_Line.SetValue(0, 0, 0, h);

            var n = r / 2;
            // n is half the corner span, and angle is the central angle, in degrees, of a chord
            // a/2 in a circle of radius n. Because r ≥ 2a/√3, the Asin argument a/(2r) is at most
            // √3/4 and stays in range. Example a = 10, r ≈ 11.55: angle ≈ 51.3°.
            double angle = 2 * Math.Asin(a / 2 / (2 * n)) * 180 / Math.PI;
            double StartAngle = 90 - angle / 2;
            // SweepAngle is computed as StartAngle + angle, so the range StartAngle..SweepAngle is
            // centred on 90°; for a = 10 that is about 64.3° to 115.7°.
            double SweepAngle = StartAngle + angle;
            // The centre at x = -a/4, y = h - n puts the arc's highest point exactly on y = h; the
            // next arc repeats it shifted by a/2 to x = +a/4.
            var s = new Vector2D((a / 2 - a) / 2, -n + h);
            vp_Arc arc = new vp_Arc();
            result.Add(arc);
            arc.SetValue(s.X, s.Y, n, StartAngle, SweepAngle);
            s.X += a / 2;
            arc = new vp_Arc();
            result.Add(arc);
            arc.SetValue(s.X, s.Y, n, StartAngle, SweepAngle);
            s.X -= a / 2;
            // For the bottom pair, X returns to -a/4, the centres move to y = n and both angles
            // turn by 180°, so these arcs bulge downward and touch y = 0.
            s.Y = n;
            StartAngle += 180;
            SweepAngle += 180;
            arc = new vp_Arc();
            result.Add(arc);
            arc.SetValue(s.X, s.Y, n, StartAngle, SweepAngle);
            s.X += a / 2;
            arc = new vp_Arc();
            result.Add(arc);
            arc.SetValue(s.X, s.Y, n, StartAngle, SweepAngle);

            result.Move(nut.StartPosition.X, nut.StartPosition.Y);

            return result;
        }

        /// <summary>
        /// 螺母侧视图
        /// </summary>
        /// <param name="viewport"></param>
        /// <param name="nut"></param>
        /// <returns></returns>
        public static vp_PartPicture CreateNutSideView(vp_Viewport viewport, IScNut nut)
        {
            var result = new vp_PartPicture(viewport);

            double r = Math.Max(nut.CornerWidth, 2 * nut.WrenchSize / Math.Sqrt(3));
            double a = nut.WrenchSize;

            // c = a·tan30°/2 = a/(2√3), half of one hexagon side; for a = 10, c ≈ 2.89, so the
            // middle face spans y = -c..c.
            double c = Math.Tan(Math.PI / 6) * a / 2;
            double m = 0.75 * r;
            var chord = 2 * c;
            // m = 0.75r is the radius of the middle-face arc, and angle subtends the full side 2c.
            // The Asin argument c/(0.75r) is at most 1/3 given r ≥ 2a/√3. Example a = 10, r ≈
            // 11.55: m ≈ 8.66, angle ≈ 38.9°.
            double angle = 2 * Math.Asin(chord / (2 * m)) * 180 / Math.PI;
            // height is the sagitta of that arc, m·(1 − cos(angle/2)), about 0.50 for a = 10.
            double height = 0.75 * r * (1 - Math.Cos(angle / 2 * Math.PI / 180));   //虚拟连接圆外长

            double h = nut.Height;
            // Dividing by tan 45°, which is 1, makes t equal to height, so the outline's corner
            // cuts run at 45°.
            double t = height / Math.Tan(Math.PI / 4);   //虚拟连接圆到侧视图底部距离
            var vp_Nut = new vp_Polygon();
            result.Add(vp_Nut);
            vp_Nut.CreatePoints(8);

            {
                // The eight points trace an h by r rectangle whose corners are each cut by t along
                // x and by height along y. Points 3 to 5 mirror points 2, 1 and 0 in y, and points
                // 6 and 7 read points 3 and 2, so this order must be kept.
                vp_Nut.SetPoint(0, t, -r / 2);
                vp_Nut.SetPoint(1, h - t, -r / 2);
                vp_Nut.SetPoint(2, h, -r / 2 + height);
                vp_Nut.SetPoint(3, vp_Nut.get_Point(2).X, -vp_Nut.get_Point(2).Y);
                vp_Nut.SetPoint(4, vp_Nut.get_Point(1).X, -vp_Nut.get_Point(1).Y);
                vp_Nut.SetPoint(5, vp_Nut.get_Point(0).X, -vp_Nut.get_Point(0).Y);
                vp_Nut.SetPoint(6, 0, vp_Nut.get_Point(3).Y);
                vp_Nut.SetPoint(7, 0, vp_Nut.get_Point(2).Y);
                vp_Nut.FillColor = Color.DimGray;
            }
            var vp_Line = new vp_Line();
            result.Add(vp_Line);
            // These two lines, at y = ±c across the full height, mark the edges of the face seen
            // head-on.
            vp_Line.SetValue(0, c, h, c);
            vp_Line = new vp_Line();
            result.Add(vp_Line);
            vp_Line.SetValue(0, -c, h, -c);


            Double StartAngle = 360 - angle / 2;
            double SweepAngle = StartAngle + angle;
            // The centre (h − m, 0) puts this arc's rightmost point on x = h; the second arc,
            // centred at (m, 0) with angles turned 180°, touches x = 0.
            var w = new Vector2D((-m + h), 0);
            var vp_Arc = new vp_Arc();
            result.Add(vp_Arc);
            vp_Arc.SetValue(w.X, w.Y, m, StartAngle, SweepAngle);
            StartAngle += 180;
            SweepAngle += 180;
            w = new Vector2D(m, 0);
            vp_Arc = new vp_Arc();
            result.Add(vp_Arc);
            vp_Arc.SetValue(w.X, w.Y, m, StartAngle, SweepAngle);

            // Each outer face is c wide, and its arc must pass through both face ends while
            // bulging by t. The triangle (c/2, 0), (0, t), (−c/2, 0) gives those three points, and
            // d1·d2·d3/(4·area) is its circumradius.
            var v1 = new Vector2D(c / 2, 0);
            var v2 = new Vector2D(0, t);
            var v3 = new Vector2D(-c / 2, 0);
            var d1 = VectorGeo.Distance(v1, v2);
            var d2 = VectorGeo.Distance(v2, v3);
            var d3 = VectorGeo.Distance(v3, v1);
            var triangleArea = GetPolygonArea(new Vector2D[] { v1, v2, v3 });
            m = d1 * d2 * d3 / (4 * triangleArea);
            chord = c;
            // angle now subtends chord c in the circle with the new radius m.
            angle = 2 * Math.Asin(chord / (2 * m)) * 180 / Math.PI;
            StartAngle = 360 - angle / 2;
            SweepAngle = StartAngle + angle;



            //最后的螺母部分
            w = new Vector2D((h - m), r / 2 - c / 2);
            // Centres at y = ±(r/2 − c/2) place each arc over an outer face spanning r/2 − c..r/2,
            // or its mirror below. The first pair sits against x = h; the second pair, turned 180°
            // and centred at x = m, sits against x = 0.
            vp_Arc = new vp_Arc();
            result.Add(vp_Arc);
            vp_Arc.SetValue(w.X, w.Y, m, StartAngle, SweepAngle);
            w = new Vector2D((h - m), -r / 2 + c / 2);
            vp_Arc = new vp_Arc();
            result.Add(vp_Arc);
            vp_Arc.SetValue(w.X, w.Y, m, StartAngle, SweepAngle);
            StartAngle += 180;
            SweepAngle += 180;
            vp_Arc = new vp_Arc();
            result.Add(vp_Arc);
            vp_Arc.SetValue(m, -r / 2 + c / 2, m, StartAngle, SweepAngle);
            vp_Arc = new vp_Arc();
            result.Add(vp_Arc);
            vp_Arc.SetValue(m, r / 2 - c / 2, m, StartAngle, SweepAngle);
            result.Move(nut.StartPosition.Y, nut.StartPosition.Z);
            return result;
        }
      
        /// <summary>
        /// Adds half the cross product of each consecutive pair points[i-1], points[i], which gives
        /// a signed area that is positive for counter-clockwise order. The pair from the last point
        /// back to the first is not added, and fewer than two points return 0. In the side view's
        /// triangle that pair lies on y = 0 and contributes nothing, so the result there is c·t/2.
        /// </summary>
        public static double GetPolygonArea(Vector2D[] points)
        {
            double area = 0;
            double s;

            for (int i = 1; i <= points.Length - 1; i++)
            {
                s = points[i - 1].X * points[i].Y - points[i].X * points[i - 1].Y;
                area += s / 2.0;
            }

            return area;
        }
        /// <summary>
        /// 螺母主视图
        /// </summary>
        /// <param name="viewport"></param>
        /// <param name="nut"></param>
        /// <returns></returns>
        public static vp_PartPicture CreateNutFrontView(vp_Viewport viewport, IScNut nut)
        {
            var result = new vp_PartPicture(viewport);

            // Here c is the same corner span that the other views call r.
            double c = Math.Max(nut.CornerWidth, 2 * nut.WrenchSize / Math.Sqrt(3));
            double a = nut.WrenchSize;

            var vp_Nut = new vp_Polygon();
            result.Add(vp_Nut);
            vp_Nut.CreatePoints(6);
            // Starting from (0, −c/2) puts one corner straight below the centre; each later corner
            // is the previous vector rotated by 60, all at distance c/2.
            var vector = new Vector2D(0, -c / 2);
            for (int i = 0; i < 6; i++)
            {
                if (i > 0)
                {
                    vector.Rotate(60);
                }
                vp_Nut.SetPoint(i, vector.X, vector.Y);
            }
            vp_Nut.FillColor = Color.DimGray;

            var vp_SideHole = new vp_Circle();
            result.Add(vp_SideHole);
            // Radius a/2 − 0.5 keeps this circle 0.5 inside the flats, whose inscribed radius is
            // a/2.
            vp_SideHole.SetValue(0, 0, a / 2 - 0.5);

            var vp_CenterHole = new vp_Circle();
            result.Add(vp_CenterHole);
            // The bore radius comes from nut.Size, and it is filled light gray against the dim
            // gray body.
            vp_CenterHole.SetValue(0, 0, nut.Size / 2);
            vp_CenterHole.FillColor = Color.LightGray;
            result.Move(nut.StartPosition.X, nut.StartPosition.Z);

            return result;
        }

        private static void GetNutData(int sizeM, out double c, out double a, out double h)
        {
            h = sizeM - 1.2;
            a = sizeM * 1.5;

            switch (sizeM)
            {
                case 12:
                    h = 10.8;
                    break;
                case 16:
                    h = 14.8;
                    break;
                case 20:
                    h = 18;
                    break;
                case 22:
                    h = 19.4;
                    a = 34;
                    break;
                case 24:
                    h = 21.5;
                    break;
                case 27:
                    h = 23.8;
                    a = 41;
                    break;
                case 30:
                    h = 25.6;
                    a = 46;
                    break;
                case 36:
                    h = 31;
                    a = 55;
                    break;
                default:
                    break;
            }

            c = a / Math.Cos(Math.PI / 6);
        }
    }
}
