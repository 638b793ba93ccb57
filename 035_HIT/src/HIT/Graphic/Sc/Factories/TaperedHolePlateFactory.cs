/*
 * Builds front, side and top drawings of a plate with two slanted slot holes, each drawing a
 * vp_PartPicture of shapes placed by the plate's StartPosition. All public front-view overloads
 * call one private builder, passing either no discs or the Disc of two pressure anchors or bars. A
 * given disc replaces the matching hole with polygons from
 * PolygonFactory.CreatePolygonWithClipping, fed by the hole's vertices from
 * GetVectorPointsFromPolygon and a 64-point circle from GetVectorPointFromDisc. The front view
 * ends with a logo centered on the plate, while the side and top views use only plate dimensions.
 */
using SellaVia.Math;
using SellaVia.ViewGraphic;
using HIT.Data.Graphic.Sc;
using System;
using System.Drawing;
using HIT.Contract.Sc;

namespace HIT.Graphic.Sc.Factories
{
    internal static class TaperedHolePlateFactory
    {
        /// <summary>
        /// Both discs are null here, so both holes are drawn whole.
        /// </summary>
        public static vp_PartPicture CreateTaperedHolePlateFrontView(vp_Viewport viewport, ISCTaperedHolePlate data)
            => CreateTaperedHolePlateFrontView(viewport, data, (IScDisc)null, (IScDisc)null);

        /// <summary>
        /// Both anchors must be non-null, since their Disc is read before the builder runs.
        /// </summary>
        public static vp_PartPicture CreateTaperedHolePlateFrontView(vp_Viewport viewport, ISCTaperedHolePlate data, IScPressureAnchor anchorLeft, IScPressureAnchor anchorRigh)
            => CreateTaperedHolePlateFrontView(viewport, data, anchorLeft.Disc, anchorRigh.Disc);

        /// <summary>
        /// Both bars must be non-null, since their Disc is read before the builder runs.
        /// </summary>
        public static vp_PartPicture CreateTaperedHolePlateFrontView(vp_Viewport viewport, ISCTaperedHolePlate data, IScPressureBar barLeft, IScPressureBar barRight)
            => CreateTaperedHolePlateFrontView(viewport, data, barLeft.Disc, barRight.Disc);

        /// <summary>
        /// Adds, in this order, the rounded plate outline, the chamfer line, the left and right
        /// holes, then the logo; every shape is offset by StartPosition.X horizontally and
        /// StartPosition.Z vertically.
        /// </summary>
        private static vp_PartPicture CreateTaperedHolePlateFrontView(vp_Viewport viewport, ISCTaperedHolePlate data, IScDisc discLeft, IScDisc discRight)
        {
            //picture frame
            var container = new vp_PartPicture(viewport);

            //blechable
            var radiusOfRounding = data.RadiusOfRounding;
            var polygon = new vp_Polygon();
            container.Add(polygon);
            // The outline is four straight runs joined by four 90-degree CreateCurve calls sized
            // by RadiusOfRounding, starting on the x = 0 side one radius above y = 0 and going
            // round the corners in turn.
            polygon.NewPoint(new vp_Point(0, radiusOfRounding));
            polygon.CreateCurve(radiusOfRounding, 0, 90);
            polygon.NewPoint(new vp_Point(data.Width - radiusOfRounding, 0));
            polygon.CreateCurve(0, radiusOfRounding, 90);
            polygon.NewPoint(new vp_Point(data.Width, data.Height - radiusOfRounding));
            polygon.CreateCurve(-radiusOfRounding, 0, 90);
            polygon.NewPoint(new vp_Point(radiusOfRounding, data.Height));
            polygon.CreateCurve(0, -radiusOfRounding, 90);

            //Blechposition
            polygon.Move(data.StartPosition.X, data.StartPosition.Z);
            polygon.FillColor = Color.LightGray;

            //chamfer
            var chamferSizeRoR = data.Chamfer < data.RadiusOfRounding ? radiusOfRounding - Math.Cos(Math.Asin((data.RadiusOfRounding - data.Chamfer) / radiusOfRounding)) * radiusOfRounding : 0;
            var line = new vp_Line();
            container.Add(line);
            line.SetValue(chamferSizeRoR, data.Height - data.Chamfer
                , data.Width - chamferSizeRoR, data.Height - data.Chamfer);
            line.Move(data.StartPosition.X, data.StartPosition.Z);


            //taperhole 1 left
            var polygonTopLeftCenterPoint = new vp_Point(0, 0);
            // From here radiusOfRounding holds the hole radius, half of TaperedHoleDiameter.
            radiusOfRounding = data.TaperedHoleDiameter / 2;
            var polygonTopLeft = new vp_Polygon(viewport);
            // The slot is built level at the origin: a curved end, a straight run, the other
            // curved end, each CreateCurve given 180 degrees and 2 × 8 = 16. It is then passed to
            // Drive with the origin and TaperedHoleAngle, and moved to TaperedHoleX1/Y1 plus the
            // plate position.
            polygonTopLeft.NewPoint(new vp_Point(0, radiusOfRounding));
            polygonTopLeft.CreateCurve(0, -radiusOfRounding, 180, 2 * 8);
            // The straight run is TaperedHoleLength over the cosine of the absolute angle in
            // degrees, so once tilted by that angle its horizontal span is TaperedHoleLength.
            // Example length 100 at 60 degrees: cos = 0.5, so the run is 200.
            polygonTopLeft.NewPoint(new vp_Point(data.TaperedHoleLength / Math.Cos(Math.Abs(data.TaperedHoleAngle)/180 *Math.PI), -radiusOfRounding));
            polygonTopLeft.CreateCurve(0, radiusOfRounding, 180, 2*8);
            polygonTopLeft.Drive(polygonTopLeftCenterPoint, data.TaperedHoleAngle);
            polygonTopLeft.Move(data.TaperedHoleX1, data.TaperedHoleY1);
            polygonTopLeft.Move(data.StartPosition.X, data.StartPosition.Z);
            polygonTopLeft.FillColor = Color.White;
            // With no disc the hole is one polygon. Otherwise its final vertices and the disc
            // circle at the disc's StartPosition X and Z go to CreatePolygonWithClipping, and each
            // returned polygon is added and filled white in its place.
            if (discLeft is null)
                container.Add(polygonTopLeft);
            else
            {
                var points = GetVectorPointsFromPolygon(polygonTopLeft);
                var circlePoints = GetVectorPointFromDisc(discLeft, discLeft.StartPosition.X, discLeft.StartPosition.Z);
                var clippedPolygons = PolygonFactory.CreatePolygonWithClipping(viewport, points, circlePoints);
                clippedPolygons.ForEach(n =>
                {
                    container.Add(n);
                    n.FillColor = Color.White;
                });
            }


            //taperhole 1 right
            var polygonTopRight = new vp_Polygon(viewport);
            polygonTopRight.NewPoint(new vp_Point(0, radiusOfRounding));
            polygonTopRight.CreateCurve(0, -radiusOfRounding, 180, 16);
            polygonTopRight.NewPoint(new vp_Point(data.TaperedHoleLength / Math.Cos(Math.Abs(data.TaperedHoleAngle) / 180 * Math.PI), -radiusOfRounding));
            polygonTopRight.CreateCurve(0, radiusOfRounding, 180, 16); polygonTopRight.Drive(polygonTopLeftCenterPoint, data.TaperedHoleAngle);
            polygonTopRight.Move(data.TaperedHoleX2, data.TaperedHoleY2);
            polygonTopRight.Move(data.StartPosition.X, data.StartPosition.Z);
            polygonTopRight.FillColor = Color.White;
            if (discRight is null)
                container.Add(polygonTopRight);
            else
            {
                var points = GetVectorPointsFromPolygon(polygonTopRight);
                var circlePoints = GetVectorPointFromDisc(discRight, discRight.StartPosition.X, discRight.StartPosition.Z);
                var clippedPolygons = PolygonFactory.CreatePolygonWithClipping(viewport, points, circlePoints);
                clippedPolygons.ForEach(n =>
                {
                    container.Add(n);
                    n.FillColor = Color.White;
                });
            }
            //logo
            var logo = CreateDalnonoLogo(viewport, data);
            container.Add(logo);
            return container;
        }

        /// <summary>
        /// Copies the polygon's vertices by index into new Vector2D points; called after Drive and
        /// Move, so the points are in their final drawing positions.
        /// </summary>
        private static System.Collections.Generic.List<Vector2D> GetVectorPointsFromPolygon(vp_Polygon polygon)
        {
            var rtVal = new System.Collections.Generic.List<Vector2D>();
            for (int i = 0; i < polygon.Count; i++)
            {
                rtVal.Add(new Vector2D(polygon[i].X, polygon[i].Y));
            }
            return rtVal;
        }

        /// <summary>
        /// Approximates the disc edge with 64 points: (OuterDiameter/2, 0) is rotated by i × 5.625
        /// (360/64) and then translated to posX, posY. Example OuterDiameter 40: point 16 is
        /// rotated by 90 and lies 20 from the centre.
        /// </summary>
        private static System.Collections.Generic.List<Vector2D> GetVectorPointFromDisc(IScDisc disc, double posX, double posY)
        {
            var circlePoints = new System.Collections.Generic.List<Vector2D>();
            var nrOfPoints = 64;
            var angle = 360d / nrOfPoints;
            for (int i = 0; i < nrOfPoints; i++)
            {
                var point = new Vector2D(disc.OuterDiameter/2d, 0d);
                point.Rotate(i * angle);
                point.Translate(posX,posY);
                circlePoints.Add(point);
            }
            return circlePoints;
        }

        /// <summary>
        /// Traces a Depth × Height outline from (0,0) with relative steps, cutting the corner at x
        /// = 0, y = Height by Chamfer on both axes; the whole container moves to StartPosition Y
        /// and Z. Example Depth 30, Height 200, Chamfer 5: (0,0), (30,0), (30,200), (5,200),
        /// (0,195).
        /// </summary>
        public static vp_PartPicture CreateTaperedHolePlateSideView(vp_Viewport viewport, ISCTaperedHolePlate data)
        {
            //picture frame
            var container = new vp_PartPicture(viewport);

            //blechable
            var radiusOfRounding = data.RadiusOfRounding;
            var polygon = new vp_Polygon();
            container.Add(polygon);

            polygon.NewPoint(new vp_Point(0, 0));
            polygon.NewPointDelta(data.Depth, 0);
            polygon.NewPointDelta(0, data.Height);
            polygon.NewPointDelta(-data.Depth + data.Chamfer,0);
            polygon.NewPointDelta(-data.Chamfer, -data.Chamfer);

            polygon.FillColor = Color.LightGray;
            container.Move(data.StartPosition.Y, data.StartPosition.Z);

            return container;
        }

        /// <summary>
        /// A Width × Depth rectangle plus an open polyline along y = 0 with a CreateCurve of size
        /// Chamfer at each end and a straight run of Width − 2 × Chamfer between them; the
        /// container moves to StartPosition X and Y.
        /// </summary>
        public static vp_PartPicture CreateTaperedHolePlateTopView(vp_Viewport viewport, ISCTaperedHolePlate data)
        {
            //picture frame
            var container = new vp_PartPicture(viewport);

            //blechable
            var radiusOfRounding = data.RadiusOfRounding;
            var polygon = new vp_Polygon();
            container.Add(polygon);

            polygon.NewPoint(new vp_Point(0, 0));
            polygon.NewPointDelta(data.Width, 0);
            polygon.NewPointDelta(0, data.Depth);
            polygon.NewPointDelta(-data.Width, 0);
            polygon.FillColor = Color.LightGray;

            //chamfer
            var plateside = new vp_PolyLine();
            container.Add(plateside);
            plateside.NewPoint(new vp_Point(0, 0));
            plateside.CreateCurve(data.Chamfer, 0, -90);
            plateside.NewPointDelta(data.Width - 2*data.Chamfer, 0);
            plateside.CreateCurve(0, - data.Chamfer, -90);
            container.Move(data.StartPosition.X, data.StartPosition.Y);

            return container;
        }

        /// <summary>
        /// Two closed outlines centered on the plate face: a 21 × 20 frame 2 thick whose bottom
        /// side opens between x = 8.5 and 12.5, and a 13 × 12 shape with 4-deep notches in its
        /// bottom and top between x = 4.5 and 8.5.
        /// </summary>
        private static vp_PartPicture CreateDalnonoLogo(vp_Viewport viewport, ISCTaperedHolePlate data)
        {
            var container = new vp_PartPicture(viewport);

            System.Collections.Generic.List<Vector2D> points = new System.Collections.Generic.List<Vector2D>();

            var height = 20d;
            var width = 21d;
            var width1 = 8.5;
            var thickness = 2d;

            // Centers the 21 × 20 frame on the plate. Example Width 100, Height 60, start (0, 0):
            // offset (50 − 10.5, 30 − 10) = (39.5, 20).
            var offSet = new Vector2D(data.Width / 2 - width / 2 + data.StartPosition.X, data.Height / 2 - height / 2 + data.StartPosition.Z);
            points.Add(new Vector2D(0, 0));
            points.Add(new Vector2D(width1, 0));
            points.Add(new Vector2D(width1, thickness));
            points.Add(new Vector2D(thickness, thickness));
            points.Add(new Vector2D(thickness, height - thickness));
            points.Add(new Vector2D(width - thickness, height - thickness));
            points.Add(new Vector2D(width - thickness, thickness));
            points.Add(new Vector2D(width - width1, thickness));
            points.Add(new Vector2D(width - width1, 0));
            points.Add(new Vector2D(width, 0));
            points.Add(new Vector2D(width, height));
            points.Add(new Vector2D(0, height));

            points.ForEach(n => n.Translate(offSet.X, offSet.Y));
            var stanardLogoPolygon = PolygonFactory.CreatePolygon(viewport, points);
            container.Add(stanardLogoPolygon);

            //winkel
            height = 12;
            width = 13;
            width1 = 4;

            points.Clear();
            points.Add(new Vector2D(0, 0));
            points.Add(new Vector2D(4.5, 0));
            points.Add(new Vector2D(4.5, width1));
            points.Add(new Vector2D(8.5, width1));
            points.Add(new Vector2D(8.5, 0));
            points.Add(new Vector2D(width, 0));
            points.Add(new Vector2D(width, height));
            points.Add(new Vector2D(width - 4.5, height));
            points.Add(new Vector2D(width - 4.5, height - width1));
            points.Add(new Vector2D(4.5, height - width1));
            points.Add(new Vector2D(4.5, height));
            points.Add(new Vector2D(0, height));

            // The literals 21 and 20 are the frame's width and height, because those variables now
            // hold the inner shape's size; with 13 × 12 both shifts are 4, centering it in the
            // frame. Keep them in step with the frame dimensions.
            offSet.X += (21 - width) / 2;
            offSet.Y += (20 - height) / 2;

            points.ForEach(n => n.Translate(offSet.X, offSet.Y));
            stanardLogoPolygon = PolygonFactory.CreatePolygon(viewport, points);
            container.Add(stanardLogoPolygon);
            return container;
        }
    }
}
