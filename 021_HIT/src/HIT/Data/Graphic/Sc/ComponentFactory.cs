/*
 * Builds the graphic Sc components for one ScTypeInfo. Bars are looked up in the database by a
 * name that depends on the type, then converted part by part through AddBarParts. Discs, nuts, the
 * protective box, the pressure anchor and the tapered hole plate are filled from fixed dimensions
 * chosen by mounting thread, insulating width or main type. The tension and pressure bars call
 * GetDisc and the nut getters with the same info, so all fittings on one bar share one thread
 * selection.
 */
using SellaVia.Math;

using HIT.Contract;
using HIT.Contract.Sc;
using HIT.Data.Graphic.Sc.Contracts;
using RENVAREX.Data.Graphic.Sc.Query;
using RENVAREX.Data.Models.Graphic.Sc;

using System;
using System.Linq;

namespace HIT.Data.Graphic.Sc
{
    internal sealed class ComponentFactory
    {
        /// <summary>
        /// Each factory instance gets its own query object from DatabaseQuery.Factory, and every
        /// bar lookup below goes through it.
        /// </summary>
        public ComponentFactory()
        {
            Query = DatabaseQuery.Factory.Create();
        }

        private DatabaseQuery Query { get; }

        /// <summary>
        /// Converts the database parts of bar into Sc parts and appends them to scBar.BarParts in
        /// the order bar.Parts yields them. Arc parts and straight parts both take their diameter
        /// from the parent bar.
        /// </summary>
        private void AddBarParts(IScReinforcementBar scBar, Bar bar)
        {
            // If either argument is null the call does nothing, so scBar's part list stays as it
            // was.
            if (scBar != null && bar != null)
            {
                IScReinforcmentBarPart scBarPart = null;
                foreach (var barPart in bar.Parts)
                {
                    // Arc parts copy start, end, radius and Mx/My unchanged. Their rotation is
                    // always set to clockwise, whatever the stored data holds.
                    if (barPart is BarPartArc)
                    {
                        var barPartArc = (BarPartArc)barPart;
                        scBarPart = new ReinforcementBarPartArc()
                        {
                            ArcStart = barPartArc.ArcStart,
                            ArcEnd = barPartArc.ArcEnd,
                            ArcRadius = barPartArc.Radius,
                            Mx = barPartArc.Mx,
                            My = barPartArc.My,
                            Diameter = bar.Diameter,
                            Rotation = EMathDirection.ClockWork
                        };
                    }
                    else if (barPart is BarPartLength)
                    {
                        var straight = (BarPartLength)barPart;
                        // Straight parts take the stored Length and start with the unit direction
                        // (1, 0) along the X axis.
                        var straightBar = new ReinforcementBarPartStraight()
                        {
                            Length = barPart.Length,
                            Direction = new UnitVector2D(1, 0),
                            Diameter = bar.Diameter,
                        };
                        // The direction is then turned by the part's Slope, so a slope of 0 keeps
                        // the part pointing along +X.
                        straightBar.Direction.Rotate(straight.Slope);

                        scBarPart = straightBar;
                    }

                    scBar.BarParts.Add(scBarPart);
                }
            }
        }


        /// <summary>
        /// Erstellt eine neue Scherbewehrung.
        /// </summary>
        /// <param name="info"></param>
        /// <returns></returns>
        public ShearReinforcementBar GetShearbar(ScTypeInfo info)
        {
            // The shear bar name depends only on info.Type. A null, empty or whitespace name means
            // the type has no shear bar, and the default value is returned before any bar lookup.
            var name = Query.GetShearbarName(info.Type);
            if (string.IsNullOrWhiteSpace(name))
            {
                return default;
            }

            // The bar row is fetched by that name; if no row matches, the default value is
            // returned as well.
            var queryBar = Query.GetBarByName(name);
            if (queryBar is null)
            {
                return default;
            }

            // A fresh ComponentPosition has all three coordinates at 0, so the bar starts at the
            // origin.
            ShearReinforcementBar result = new ShearReinforcementBar
            {
                BarType = EBarType.Shear,
                StartPosition = new ComponentPosition(),
            };

            AddBarParts(result, queryBar);

            // Fertig
            return result;
        }

        /// <summary>
        /// Erstellt eine neue Zugstange.
        /// </summary>
        /// <param name="info"></param>
        /// <returns></returns>
        public TensionBar GetTensionbar(ScTypeInfo info)
        {
            // This follows the same lookup chain as the shear bar, using the tension bar name for
            // info.Type; a blank name or a missing bar yields the default value.
            var name = Query.GetTensionbarName(info.Type);
            if (string.IsNullOrWhiteSpace(name))
            {
                return default;
            }

            var queryBar = Query.GetBarByName(name);
            if (queryBar is null)
            {
                return default;
            }

            // A tension bar carries one disc, a normal nut and a small nut, all sized from
            // info.MountingThread. For thread 22 the two nuts are 19.4 and 10 high.
            TensionBar result = new TensionBar
            {
                BarType = EBarType.Tension,
                StartPosition = new ComponentPosition(),

                Disc1 = GetDisc(info),
                Nut1 = GetNormalNut(info),
                Nut2 = GetSmallNut(info)
            };

            // After the parts are appended, the last one is flagged as stainless steel. The cast
            // requires that last part to be straight, and a bar with no parts makes Last() throw.
            AddBarParts(result, queryBar);
            ((ReinforcementBarPartStraight)result.BarParts.Last()).StainlessSteel = true;

            // Fertig
            return result;
        }

        /// <summary>
        /// Erstellt eine neue Drucklast-Stange.
        /// </summary>
        /// <param name="info"></param>
        /// <returns></returns>
        public PressureBar GetPressurebar(ScTypeInfo info)
        {
            var name = Query.GetPressurebarName(info.Type);
            if (string.IsNullOrWhiteSpace(name))
            {
                return default;
            }

            var queryBar = Query.GetBarByName(name);
            if (queryBar is null)
            {
                return default;
            }

            // Unlike the tension bar, a pressure bar gets a single disc and a single normal nut.
            PressureBar result = new PressureBar()
            {
                BarType = EBarType.Pressure,
                StartPosition = new ComponentPosition(),
                Disc = GetDisc(info),
                Nut = GetNormalNut(info),
            };

            AddBarParts(result, queryBar);
            ((ReinforcementBarPartStraight)result.BarParts.Last()).StainlessSteel = true;

            // Fertig
            return result;
        }

        /// <summary>
        /// Erstellt eine neue Stirrup-Stange.
        /// </summary>
        /// <param name="info"></param>
        /// <returns></returns>
        public StirrupBar GetStirrupbar(ScTypeInfo info)
        {
            // Stirrup bars use the same name and bar lookup and return the default value when
            // either step finds nothing.
            var name = Query.GetStirrupbarName(info.Type);
            if (string.IsNullOrWhiteSpace(name))
            {
                return default;
            }

            var queryBar = Query.GetBarByName(name);
            if (queryBar is null)
            {
                return default;
            }

            // Stirrups get no fittings and no stainless part; only the type, the origin and the
            // parts are set.
            StirrupBar result = new StirrupBar
            {
                BarType = EBarType.Stirrup,
                StartPosition = new ComponentPosition()
            };

            AddBarParts(result, queryBar);

            return result;
        }

        /// <summary>
        /// Erstellt einen neuen Protective Box.
        /// </summary>
        /// <param name="info"></param>
        /// <returns></returns>
        public ProtectiveBox GetProtectiveBox(ScTypeInfo info)
        {
            // Width is fixed at 250 and height comes from info.Height. Depth is 80 for insulating
            // width HP and 120 for any other width.
            return new ProtectiveBox
            {
                Width = 250,
                Height = info.Height,
                Depth = info.InsulatingWidth == EInsulatingWidth.HP ? 80 : 120,
                StartPosition = new ComponentPosition { X = 0, Y = 0, Z = 0 }
            };
        }

        /// <summary>
        /// Erstellt einen neuen Disc.
        /// </summary>
        /// <param name="info"></param>
        /// <returns></returns>
        public Disc GetDisc(ScTypeInfo info)
        {
            Disc result = new Disc();

            // Any thread value other than 22, including 16, falls to the first branch. For
            // example, a thread of 20 gets the 16.5 inner and 35 outer diameter.
            switch ((int)info.MountingThread)
            {
                case 16:
                default:
                    result.InnerDiameter = 16.5;
                    result.OuterDiameter = 35;
                    result.Size = 35;
                    result.Thickness = 8;
                    break;
                case 22:
                    result.InnerDiameter = 22.5;
                    result.OuterDiameter = 41;
                    result.Size = 41;
                    result.Thickness = 8;
                    break;
            };

            return result;
        }

        /// <summary>
        /// Erstellt eine neue Normal-Nut.
        /// </summary>
        /// <param name="info"></param>
        /// <returns></returns>
        public Nut GetNormalNut(ScTypeInfo info)
        {
            Nut result = new Nut();

            // Thread selection works as in GetDisc: only 22 picks the larger nut, and every other
            // value gets wrench size 24 and height 14.8.
            switch ((int)info.MountingThread)
            {
                case 16:
                default:
                    result.CornerWidth = 26.75;
                    result.WrenchSize = 24;
                    result.Size = 16;
                    result.Height = 14.8;
                    break;
                case 22:
                    result.CornerWidth = 37.29;
                    result.WrenchSize = 34;
                    result.Height = 19.4;
                    result.Size = 22;
                    break;
            };

            return result;
        }

        /// <summary>
        /// Erstellt eine neue Small-Nut.
        /// </summary>
        /// <param name="info"></param>
        /// <returns></returns>
        public Nut GetSmallNut(ScTypeInfo info)
        {
            Nut result = new Nut();

            // The thread selection matches the normal nut, but the nuts are lower. The default
            // branch gives height 8 instead of 14.8, and 22 gives height 10 with corner width
            // 35.03 instead of 37.29.
            switch ((int)info.MountingThread)
            {
                case 16:
                default:
                    result.CornerWidth = 26.75;
                    result.WrenchSize = 24;
                    result.Size = 16;
                    result.Height = 8;
                    break;
                case 22:
                    result.CornerWidth = 35.03;
                    result.WrenchSize = 34;
                    result.Height = 10;
                    result.Size = 22;
                    break;
            };

            return result;
        }

        /// <summary>
        /// Erstellt einen neuen Pressure-Anchor.
        /// </summary>
        /// <param name="info"></param>
        /// <returns></returns>
        public PressureAnchor GetPressureAnchor(ScTypeInfo info)
        {
            // MainType SDV has no pressure anchor, so callers receive null.
            if (info.MainType == "SDV")
            {
                return null;
            }

            PressureAnchor result = new PressureAnchor();
            // SMV and SZV differ only in head size, 60 by 40 versus 42 by 34. Any other main type
            // gets a new anchor with none of these values set.
            switch (info.MainType)
            {
                case "SMV":
                    result.BarDiameter = 14.65;
                    result.HeadDepth = 10;
                    result.HeadLength = 60;
                    result.HeadWidth = 40;
                    // Anchor length follows insulating width: 184 for HP and 224 otherwise. This
                    // is the same 40 step the box depth takes from 80 to 120.
                    result.Length = info.InsulatingWidth == EInsulatingWidth.HP ? 184 : 224;
                    result.TreadLength = 108;
                    result.Nut = GetNormalNut(info);
                    result.Disc = GetDisc(info);
                    break;
                case "SZV":
                    result.BarDiameter = 14.65;
                    result.HeadDepth = 10;
                    result.HeadLength = 42;
                    result.HeadWidth = 34;
                    result.Length = info.InsulatingWidth == EInsulatingWidth.HP ? 184 : 224;
                    result.TreadLength = 108;
                    result.Nut = GetNormalNut(info);
                    result.Disc = GetDisc(info);
                    break;
            }

            return result;
        }

        /// <summary>
        /// All plate dimensions are fixed except the hole diameter. It is 16.5 for thread 16 and
        /// 22.5 for every other thread, which matches GetDisc's inner diameters for threads 16 and
        /// 22.
        /// </summary>
        internal TaperedHolePlate GetTaperedHolePlate(ScTypeInfo info)
        {
            return new TaperedHolePlate
            {
                Width = 200,
                Height = 54,
                Depth = 15,
                TaperedHoleX1 = 22.5,
                TaperedHoleX2 = 137.5,
                TaperedHoleY1 = 27,
                TaperedHoleY2 = 27,
                TaperedHoleDiameter = (int)info.MountingThread == 16 ? 16.5 : 22.5,
                TaperedHoleLength = 40,
                TaperedHoleAngle = -14,
                Chamfer = 4,
                RadiusOfRounding = 5
            };
        }
    }
}
