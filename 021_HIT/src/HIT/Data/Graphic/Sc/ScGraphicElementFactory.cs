/*
 * Turns an element type string, given directly or as an IScElement's Type, into a graphic element
 * that holds its positioned parts. Both public Create overloads parse the string with
 * ScTypeInfo.FromElementName and pass the result to one private Create, which returns null if
 * parsing failed. That method takes each kind of part from a ComponentFactory and the insertion
 * points from a ComponentPositionFactory. It places the box and plate once, and each bar or anchor
 * kind twice, as the returned object and its clone at a pair of points. The collected items are
 * wrapped by ScGraphicElement.Create.
 */
using System;
using System.Collections.Generic;
using HIT.Contract;
using HIT.Contract.Sc;
using HIT.Data.Graphic.Sc.Contracts;

namespace HIT.Data.Graphic.Sc
{
    internal sealed class ScGraphicElementFactory : IScGraphicElementFactory
    {
        public ScGraphicElementFactory()
        {

        }

        /// <summary>
        /// Only the start of the string is checked, so text after the height digits does not change
        /// the result.
        /// </summary>
        public bool IsCorrectTypeString(string type)
        {
            return ScTypeInfo.GetTypeRegex().IsMatch(type);
        }

        public IScGraphicElement Create(string type, IServiceProvider serviceProvider)
        {
            var typeInfo = ScTypeInfo.FromElementName(type);

            return Create(typeInfo, serviceProvider);
        }

        /// <summary>
        /// element must not be null, because its Type is read before any check.
        /// </summary>
        public IScGraphicElement Create(IScElement element, IServiceProvider serviceProvider)
        {
            var typeInfo = ScTypeInfo.FromElementName(element.Type);

            return Create(typeInfo, serviceProvider, element);
        }

        /// <summary>
        /// element stays null for the string overload and is passed to BaseInfo as given.
        /// </summary>
        private IScGraphicElement Create(ScTypeInfo typeInfo, IServiceProvider serviceProvider, IScElement element = null)
        {
            if (typeInfo == null)
                return null;

            var baseInfo = new BaseInfo(element, typeInfo.Type);

            var componentFactory = new ComponentFactory();
            var elementItems = new List<IGraphicItem>();
            var positionFactory = new ComponentPositionFactory();
            // Must run before any InsertPoint is read; until then every point is null.
            positionFactory.Create(typeInfo, serviceProvider);

            var protectiveBox = componentFactory.GetProtectiveBox(typeInfo);
            // Null parts are skipped throughout, and the box keeps whatever StartPosition
            // ComponentFactory gave it.
            if (protectiveBox != null)
                elementItems.Add(protectiveBox);

            var taperedHolePlate = componentFactory.GetTaperedHolePlate(typeInfo);
            if (taperedHolePlate != null)
            {
                // The plate takes point 1 itself rather than a copy, so it shares that object with
                // the position factory.
                taperedHolePlate.StartPosition = positionFactory.InsertPoint1;
                elementItems.Add(taperedHolePlate);
            }

            var pressurebar = componentFactory.GetPressurebar(typeInfo);

            if (pressurebar != null)
            {
                var oben = pressurebar;
                // Clone gives unten its own nut and disc, so the positions set on oben's nut and
                // disc below do not move unten's. The bar parts list stays shared.
                var unten = pressurebar.Clone();

                oben.StartPosition = positionFactory.InsertPoint2;
                // The disc starts at Y -41 and the nut one nut height further toward negative Y;
                // for example, a nut height of 13 puts it at -54. X and Z follow the bar.
                oben.Disc.StartPosition = new ComponentPosition
                {
                    X = oben.StartPosition.X,
                    Y = -41,
                    Z = oben.StartPosition.Z
                };
                oben.Nut.StartPosition = new ComponentPosition
                {
                    X = oben.StartPosition.X,
                    Y = -41 - oben.Nut.Height,
                    Z = oben.StartPosition.Z
                };

                // unten goes to point 3 with the same Y values for disc and nut.
                unten.StartPosition = positionFactory.InsertPoint3;
                unten.Disc.StartPosition = new ComponentPosition
                {
                    X = unten.StartPosition.X,
                    Y = -41,
                    Z = unten.StartPosition.Z
                };
                unten.Nut.StartPosition = new ComponentPosition
                {
                    X = unten.StartPosition.X,
                    Y = -41 - unten.Nut.Height,
                    Z = unten.StartPosition.Z
                };

                elementItems.Add(oben);
                elementItems.Add(unten);

            }

            // Anchors take points 2 and 3 just as the pressure bars do, so if both parts exist
            // they hold the same position objects.
            var pressureAnchor = componentFactory.GetPressureAnchor(typeInfo);
            if (pressureAnchor != null)
            {
                var oben = pressureAnchor;
                // PressureAnchor.Clone gives the copy its own nut and disc, so the positions set
                // below stay separate for oben and unten.
                var unten = pressureAnchor.Clone();

                oben.StartPosition = positionFactory.InsertPoint2;
                oben.Disc.StartPosition = new ComponentPosition
                {
                    X = oben.StartPosition.X,
                    Y = -41,
                    Z = oben.StartPosition.Z
                };
                oben.Nut.StartPosition = new ComponentPosition
                {
                    X = oben.StartPosition.X,
                    Y = -41 - oben.Nut.Height,
                    Z = oben.StartPosition.Z
                };

                unten.StartPosition = positionFactory.InsertPoint3;
                unten.Disc.StartPosition = new ComponentPosition
                {
                    X = unten.StartPosition.X,
                    Y = -41,
                    Z = unten.StartPosition.Z
                };
                unten.Nut.StartPosition = new ComponentPosition
                {
                    X = unten.StartPosition.X,
                    Y = -41 - unten.Nut.Height,
                    Z = unten.StartPosition.Z
                };

                elementItems.Add(oben);
                elementItems.Add(unten);

            }

            var shearbar = componentFactory.GetShearbar(typeInfo);

            if (shearbar != null)
            {
                var oben = shearbar;
                // Shear bars go to points 4 and 5, and stirrup bars to points 6 and 7; neither
                // carries a nut or disc.
                var unten = shearbar.Clone();

                oben.StartPosition = positionFactory.InsertPoint4;
                unten.StartPosition = positionFactory.InsertPoint5;

                elementItems.Add(oben);
                elementItems.Add(unten);
            }

            var stirrupbar = componentFactory.GetStirrupbar(typeInfo);

            if (stirrupbar != null)
            {
                var oben = stirrupbar;
                var unten = stirrupbar.Clone();

                oben.StartPosition = positionFactory.InsertPoint6;
                unten.StartPosition = positionFactory.InsertPoint7;

                elementItems.Add(oben);
                elementItems.Add(unten);
            }

            var tensionbar = componentFactory.GetTensionbar(typeInfo);

            if (tensionbar != null)
            {
                var oben = tensionbar;
                var unten = tensionbar.Clone();

                // Tension bars use points 8 and 9. Disc1 and Nut1 follow the same Y rule as the
                // pressure bars, and Nut2 sits at a fixed Y of -15.
                oben.StartPosition = positionFactory.InsertPoint8;
                oben.Disc1.StartPosition = new ComponentPosition
                {
                    X = oben.StartPosition.X,
                    Y = -41,
                    Z = oben.StartPosition.Z
                };
                oben.Nut1.StartPosition = new ComponentPosition
                {
                    X = oben.StartPosition.X,
                    Y = -41 - oben.Nut1.Height,
                    Z = oben.StartPosition.Z
                };
                oben.Nut2.StartPosition = new ComponentPosition()
                {
                    X = oben.StartPosition.X,
                    Y = -15,
                    Z = oben.StartPosition.Z
                };

                unten.StartPosition = positionFactory.InsertPoint9;
                unten.Disc1.StartPosition = new ComponentPosition
                {
                    X = unten.StartPosition.X,
                    Y = -41,
                    Z = unten.StartPosition.Z
                };
                unten.Nut1.StartPosition = new ComponentPosition
                {
                    X = unten.StartPosition.X,
                    Y = -41 - unten.Nut1.Height,
                    Z = unten.StartPosition.Z
                };
                unten.Nut2.StartPosition = new ComponentPosition
                {
                    X = unten.StartPosition.X,
                    Y = -15,
                    Z = unten.StartPosition.Z
                };

                elementItems.Add(oben);
                elementItems.Add(unten);
            }

            // Items come out in the order box, plate, pressure bars, anchors, shear bars, stirrup
            // bars, tension bars, with oben before unten in each pair.
            return ScGraphicElement.Create(baseInfo, elementItems);
        }
    }
}
