/*
 * Hands out a fixed set of drawing components with hard-coded sizes and absolute StartPosition
 * values, with no database lookup and no arguments. Most parts come as left and right pairs that
 * differ only in X: discs, nuts, anchors and stirrups at 66 and 181, and tension bars at 90 and
 * 160. Every call builds new objects. Anchors and pressure bars take their disc and nut from the
 * left or right getters, so they inherit those positions. Bar shapes are listed part by part. Each
 * arc's start and end angles are set so that its clockwise tangent continues the straight parts
 * before and after it.
 */
using SellaVia.Math;

using HIT.Contract;
using HIT.Contract.Sc;
using RENVAREX.Data.Models.Graphic.Sc;

using System;

namespace HIT.Data.Graphic.Sc
{
    /// <summary>
    /// Returns one fixed, positioned component set for drawing without a database, in the left and
    /// right pairs used by tests.
    /// </summary>
    internal sealed class ComponentMockFactory
    {
        /// <summary>
        /// Width 250 and depth 80 are what the real factory gives for the 80 mm insulation. The
        /// height is fixed at 200, and the box is placed at the origin.
        /// </summary>
        internal IScComponent GetProtectiveBox()
        {
            IScProtectiveBox result =
                new ProtectiveBox
                {
                    Width = 250,
                    Height = 200,
                    Depth = 80,
                    StartPosition = new ComponentPosition { X = 0, Y = 0, Z = 0 }
                };
            return result;
        }

        /// <summary>
        /// Same plate as the real factory for thread 16, placed at a fixed offset.
        /// </summary>
        internal IScComponent GetTaperedHolePlate()
        {
            // With the plate starting at X 23.5, the holes at offsets 22.5 and 137.5 are 115
            // apart, the same spacing as the left and right discs at 66 and 181.
            var result = new TaperedHolePlate()
            {
                Width = 200,
                Height = 54,
                Depth = 15,
                TaperedHoleX1 = 22.5,
                TaperedHoleX2 = 137.5,
                TaperedHoleY1 = 27,
                TaperedHoleY2 = 27,
                TaperedHoleDiameter = 16.5,
                TaperedHoleLength = 40,
                TaperedHoleAngle = -14,
                Chamfer = 4,
                RadiusOfRounding = 5,
                StartPosition = new ComponentPosition { X = 23.5, Y = -15, Z = 18.325 },
            };
            return result;
        }

        /// <summary>
        /// Left and right discs differ only in X, 66 versus 181, which are also the X values of the
        /// matching nuts and anchors.
        /// </summary>
        internal IScComponent GetDiscLeft()
        {
            // Same sizes as the real factory's thread-16 disc; Y -15 matches the plate's Y.
            var result = new Disc
            {
                InnerDiameter = 16.5,
                OuterDiameter = 35,
                Size = 35,
                Thickness = 8,
                StartPosition = new ComponentPosition { X = 66, Y = -15, Z = 40.325 }
            };

            return result;
        }

        internal IScComponent GetDiscRight()
        {
            // Right copy of the left disc at X 181.
            var result = new Disc
            {
                InnerDiameter = 16.5,
                OuterDiameter = 35,
                Size = 35,
                Thickness = 8,
                StartPosition = new ComponentPosition { X = 181, Y = -15, Z = 40.325 }
            };

            return result;
        }

        internal IScComponent GetNutLeft()
        {
            // 24 / cos(0.5235987755982988) ≈ 27.71, so this corner width is computed from the
            // wrench size rather than being the 26.75 the real factory uses for thread 16. Height
            // 10 also differs from its 14.8. Y -25 sits 10 beyond the disc's -15, which equals
            // this height.
            var result = new Nut()
            {
                CornerWidth = 24 / Math.Cos(0.5235987755982988),
                WrenchSize = 24,
                Size = 16,
                Height = 10,
                StartPosition = new ComponentPosition { X = 66, Y = -25, Z = 40.325 }
            };

            return result;
        }

        internal IScComponent GetNutRight()
        {
            // Same nut as the left one, moved to X 181.
            var result = new Nut
            {
                CornerWidth = 24 / Math.Cos(0.5235987755982988),
                WrenchSize = 24,
                Size = 16,
                Height = 10,
                StartPosition = new ComponentPosition { X = 181, Y = -25, Z = 40.325 },
            };

            return result;
        }

        /// <summary>
        /// Builds its own disc and nut, so each anchor owns fresh instances rather than sharing
        /// them.
        /// </summary>
        internal IScComponent GetPressureAnchorLeft()
        {
            // Head 42 by 34 and length 184 match the real factory's SZV anchor for the 80 mm
            // insulation, but the tread length is 60 instead of 108.
            var result = new PressureAnchor
            {
                BarDiameter = 14.65,
                Disc = (Disc)GetDiscLeft(),
                Nut = (Nut)GetNutLeft(),
                HeadDepth = 10,
                HeadLength = 42,
                HeadWidth = 34,
                Length = 184,
                TreadLength = 60,
                StartPosition = new ComponentPosition(),
            };
            // The anchor starts at the nut's X, so moving the nut moves the anchor with it.
            result.StartPosition.X = result.Nut.StartPosition.X - 0;
            // Y -75 and Z 40.325 equal the pressure bars' values, so anchor and pressure bar on
            // one side share a start point.
            result.StartPosition.Y = -75;
            result.StartPosition.Z = 40.325; ;

            return result;
        }


        internal IScComponent GetPressureAnchorRight()
        {
            // Mirror of the left anchor, built from the right disc and nut, so its X comes out as
            // 181.
            var result = new PressureAnchor
            {
                BarDiameter = 14.65,
                Disc = (Disc)GetDiscRight(),
                Nut = (Nut)GetNutRight(),
                HeadDepth = 10,
                HeadLength = 42,
                HeadWidth = 34,
                Length = 184,
                TreadLength = 60,
                StartPosition = new ComponentPosition(),
            };
            // Takes X from the right nut, 181.
            result.StartPosition.X = result.Nut.StartPosition.X - 0;
            result.StartPosition.Y = -75;
            result.StartPosition.Z = 40.325;

            return result;
        }

        /// <summary>
        /// Tension bar of two straight 14 mm parts, 265 then 655; only the second is stainless,
        /// matching the real factory's last-part rule.
        /// </summary>
        internal IScComponent GetTensionBarLeft()
        {
            // Disc and nuts are built inline rather than through GetDiscLeft and GetNutLeft. X 90
            // is therefore written in four places, Disc1, Nut1, Nut2 and StartPosition, and all
            // four must change together to move the bar.
            TensionBar result = new TensionBar()
            {
                BarType = EBarType.Tension,
            };

            result.Disc1 = new Disc
            {
                InnerDiameter = 16.5,
                OuterDiameter = 35,
                Size = 35,
                Thickness = 8,
                StartPosition = new ComponentPosition { X = 90, Y = -15, Z = 173 }
            };

            result.Nut1 = new Nut
            {
                CornerWidth = 24 / Math.Cos(0.5235987755982988),
                WrenchSize = 24,
                Size = 16,
                Height = 10,
                StartPosition = new ComponentPosition { X = 90, Y = -25, Z = 173 },
            };

            // Nut2 is the thinner nut, height 5 against Nut1's 10, and sits at Y 0 instead of -25.
            result.Nut2 = new Nut
            {
                CornerWidth = 24 / Math.Cos(0.5235987755982988),
                WrenchSize = 24,
                Size = 16,
                Height = 5,
                StartPosition = new ComponentPosition { X = 90, Y = 0, Z = 173 },
            };

            // StartPosition is set after construction; Y -74 sits 1 below the -75 used by the
            // pressure parts.
            result.StartPosition = new ComponentPosition();
            result.StartPosition.X = 90;
            result.StartPosition.Y = -74;
            result.StartPosition.Z = 173;

            // Both parts run along +X, giving a straight bar of 265 + 655 = 920 at diameter 14.
            result.BarParts.Add(new ReinforcementBarPartStraight { Diameter = 14, Length = 265, Direction = new UnitVector2D(1, 0) });
            result.BarParts.Add(new ReinforcementBarPartStraight { Diameter = 14, Length = 655, Direction = new UnitVector2D(1, 0), StainlessSteel = true });

            return result;
        }

        internal IScComponent GetTensionBarRight()
        {
            // Right copy of the left tension bar, 70 further along X at 160 for every part.
            TensionBar result = new TensionBar()
            {
                BarType = EBarType.Tension,
            };

            result.Disc1 = new Disc
            {
                InnerDiameter = 16.5,
                OuterDiameter = 35,
                Size = 35,
                Thickness = 8,
                StartPosition = new ComponentPosition { X = 160, Y = -15, Z = 173 }
            };

            result.Nut1 = new Nut
            {
                CornerWidth = 24 / Math.Cos(0.5235987755982988),
                WrenchSize = 24,
                Size = 16,
                Height = 10,
                StartPosition = new ComponentPosition { X = 160, Y = -25, Z = 173 },
            };

            result.Nut2 = new Nut
            {
                CornerWidth = 24 / Math.Cos(0.5235987755982988),
                WrenchSize = 24,
                Size = 16,
                Height = 5,
                StartPosition = new ComponentPosition { X = 160, Y = 0, Z = 173 },
            };

            result.StartPosition = new ComponentPosition();
            result.StartPosition.X = 160;
            result.StartPosition.Y = -74;
            result.StartPosition.Z = 173;

            result.BarParts.Add(new ReinforcementBarPartStraight { Diameter = 14, Length = 265, Direction = new UnitVector2D(1, 0) });
            result.BarParts.Add(new ReinforcementBarPartStraight { Diameter = 14, Length = 655, Direction = new UnitVector2D(1, 0), StainlessSteel = true });

            return result;
        }

        /// <summary>
        /// Unlike the real factory, a pressure bar here gets two straight parts, the last
        /// stainless.
        /// </summary>
        internal IScComponent GetPressureBarLeft()
        {
            // Disc and nut come from the left getters, so this bar starts at X 66, the same X as
            // the left anchor.
            IScPressureBar result = new PressureBar
            {
                BarType = EBarType.Pressure,

                Disc = (Disc)GetDiscLeft(),
                Nut = (Nut)GetNutLeft(),
                StartPosition = new ComponentPosition(),
            };
            result.StartPosition.X = result.Nut.StartPosition.X - 0;
            result.StartPosition.Y = -75;
            result.StartPosition.Z = 40.325; ;

            // Same two parts as the tension bars, 265 and 655 at diameter 14, although BarType
            // here is Pressure.
            result.BarParts.Add(new ReinforcementBarPartStraight { Diameter = 14, Length = 265, Direction = new UnitVector2D(1, 0) });
            result.BarParts.Add(new ReinforcementBarPartStraight { Diameter = 14, Length = 655, Direction = new UnitVector2D(1, 0), StainlessSteel = true });

            return result;
        }

        internal IScComponent GetPressureBarRight()
        {
            // Right copy, taking its disc and nut at X 181.
            IScPressureBar result = new PressureBar()
            {
                BarType = EBarType.Pressure,

                Disc = (Disc)GetDiscRight(),
                Nut = (Nut)GetNutRight(),
                StartPosition = new ComponentPosition(),
            };
            // Same placement as the left bar; X follows the nut at 181.
            result.StartPosition.X = result.Nut.StartPosition.X;
            result.StartPosition.Y = -75;
            result.StartPosition.Z = 40.325; ;

            result.BarParts.Add(new ReinforcementBarPartStraight { Diameter = 14, Length = 265, Direction = new UnitVector2D(1, 0) });
            result.BarParts.Add(new ReinforcementBarPartStraight { Diameter = 14, Length = 655, Direction = new UnitVector2D(1, 0), StainlessSteel = true });

            return result;
        }

        /// <summary>
        /// Shear bar: a 50° straight leg, a clockwise arc of radius 28 from 140° to 90°, then a
        /// horizontal run.
        /// </summary>
        internal IScComponent GetShearReinfocementLeft()
        {
            ShearReinforcementBar result = new ShearReinforcementBar()
            {
                BarType = EBarType.Shear,
            };

            // The shear bars sit at X 51 and 196, 145 apart, wider than the 115 between the disc
            // pairs. Z 30 is shared with the stirrups.
            result.StartPosition = new ComponentPosition { X = 51, Y = 24, Z = 30 };

            var direction = new UnitVector2D(1, 0);
            // Rotating by 50 makes the first leg rise at 50° from +X.
            direction.Rotate(50);

            // Lengths are fixed decimals matched to the arc centre; changing one needs the others
            // recomputed to keep the parts joined.
            result.BarParts.Add(new ReinforcementBarPartStraight { Diameter = 8, Length = 175.481858578796, Direction = direction });
            // Read as an offset, the centre (21.4492, -17.9981) has length 28 at -40°, which is
            // 140° - 180°. So the start angle 140° points from the centre to the arc's start.
            // Going clockwise at 140°, the tangent is (sin140°, -cos140°) ≈ (0.643, 0.766), the
            // 50° direction of the first leg.
            result.BarParts.Add(new ReinforcementBarPartArc { Diameter = 8, Mx = 21.4492, My = -17.9981, ArcStart = 140, ArcEnd = 90, ArcRadius = 28, Rotation = EMathDirection.ClockWork });
            // At the end angle 90° the clockwise tangent is (sin90°, -cos90°) = (1, 0), so this
            // horizontal run continues the arc without a kink.
            result.BarParts.Add(new ReinforcementBarPartStraight { Diameter = 8, Length = 408.94338557166, Direction = new UnitVector2D(1, 0) });

            return result;
        }

        internal IScComponent GetShearReinfocementRight()
        {
            ShearReinforcementBar result = new ShearReinforcementBar()
            {
                BarType = EBarType.Shear,
            };

            // Identical parts to the left shear bar; only StartPosition.X differs.
            result.StartPosition = new ComponentPosition { X = 196, Y = 24, Z = 30 };

            var direction = new UnitVector2D(1, 0);
            direction.Rotate(50);

            result.BarParts.Add(new ReinforcementBarPartStraight { Diameter = 8, Length = 175.481858578796, Direction = direction });
            result.BarParts.Add(new ReinforcementBarPartArc { Diameter = 8, Mx = 21.4492, My = -17.9981, ArcStart = 140, ArcEnd = 90, ArcRadius = 28, Rotation = EMathDirection.ClockWork });
            result.BarParts.Add(new ReinforcementBarPartStraight { Diameter = 8, Length = 408.94338557166, Direction = new UnitVector2D(1, 0) });

            return result;
        }

        /// <summary>
        /// Stirrup: a 240° leg, an arc, 96 upwards, a second arc, then 236 along +X.
        /// </summary>
        internal IScComponent GetStirrupBarLeft()
        {
            StirrupBar result = new StirrupBar
            {
                BarType = EBarType.Stirrup,
            };

            // X 66 lines the stirrup up with the left disc, nut and anchor. Y 110 is used by both
            // stirrups.
            result.StartPosition = new ComponentPosition { X = 66, Y = 110, Z = 30 };

            var vector2d = new UnitVector2D(1, 0);
            // Rotating +X by 240° gives roughly (-0.5, -0.866), so the first 40 leg points down
            // and to the left.
            vector2d.Rotate(240);

            result.BarParts.Add(new ReinforcementBarPartStraight { Diameter = 8, Length = 40, Direction = vector2d });
            // Centre (-17.3205, 10) is radius 20 at 150°: 20·cos150° ≈ -17.32, 20·sin150° = 10.
            result.BarParts.Add(new ReinforcementBarPartArc { Diameter = 8, Mx = -17.3205, My = 10, ArcStart = 330, ArcEnd = 180, ArcRadius = 20, Rotation = EMathDirection.ClockWork });
            // At the first arc's start angle 330°, the clockwise tangent is (sin330°, -cos330°) =
            // (-0.5, -0.866), the 240° leg direction. At its end angle 180° the tangent is (0, 1),
            // matching this vertical 96 leg.
            result.BarParts.Add(new ReinforcementBarPartStraight { Diameter = 8, Length = 96, Direction = new UnitVector2D(0, 1) });
            // Centre (20, 0) is radius 20 at 0°, meeting the vertical leg tangent at its start
            // angle 180°.
            result.BarParts.Add(new ReinforcementBarPartArc { Diameter = 8, Mx = 20, My = 0, ArcStart = 180, ArcEnd = 90, ArcRadius = 20, Rotation = EMathDirection.ClockWork });
            // The second arc ends at 90°, where the clockwise tangent is (1, 0), matching this 236
            // run along +X.
            result.BarParts.Add(new ReinforcementBarPartStraight { Diameter = 8, Length = 236, Direction = new UnitVector2D(1, 0) });

            return result;
        }

        internal IScComponent GetStirrupBarRight()
        {
            StirrupBar result = new StirrupBar()
            {
                BarType = EBarType.Stirrup,
            };

            // Right copy of the left stirrup at X 181; every bar part is the same.
            result.StartPosition = new ComponentPosition { X = 181, Y = 110, Z = 30 };

            var vector2d = new UnitVector2D(1, 0);
            vector2d.Rotate(240);

            result.BarParts.Add(new ReinforcementBarPartStraight { Diameter = 8, Length = 40, Direction = vector2d });
            result.BarParts.Add(new ReinforcementBarPartArc { Diameter = 8, Mx = -17.3205, My = 10, ArcStart = 330, ArcEnd = 180, ArcRadius = 20, Rotation = EMathDirection.ClockWork });
            result.BarParts.Add(new ReinforcementBarPartStraight { Diameter = 8, Length = 96, Direction = new UnitVector2D(0, 1) });
            result.BarParts.Add(new ReinforcementBarPartArc { Diameter = 8, Mx = 20, My = 0, ArcStart = 180, ArcEnd = 90, ArcRadius = 20, Rotation = EMathDirection.ClockWork });
            result.BarParts.Add(new ReinforcementBarPartStraight { Diameter = 8, Length = 236, Direction = new UnitVector2D(1, 0) });

            return result;
        }
    }
}
