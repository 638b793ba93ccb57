/*
 * Plain settable implementations of the HIT.Contract.Sc element interfaces, so a test can build an
 * SC element field by field and hand it to code that reads only the interfaces. Every component
 * derives from Component and so carries a start position. Bars hold an ordered list of parts. The
 * tension bar adds two nuts and a disc to that list. ScGraphicElement is just the collection of
 * graphic items that such code fills.
 */
using System.Collections.Generic;
using HIT.Contract;
using HIT.Contract.Sc;
using HIT.Data.Graphic.Sc;
using SellaVia.Math;

namespace HIT.Tests.ScGraphic
{
    // An SC element as the factories read it, described through the HIT.Contract.Sc interfaces.
    internal sealed class Position : IScComponentPosition
    {
        public Position(double x, double y, double z) { X = x; Y = y; Z = z; }
        public double X { get; set; }
        public double Y { get; set; }
        public double Z { get; set; }
    }

    internal abstract class Component : IScComponent
    {
        /// <summary>
        /// The initializer runs once per instance, so each component starts at the origin with a
        /// Position of its own, and moving one component never moves another.
        /// </summary>
        public IScComponentPosition StartPosition { get; set; } = new Position(0, 0, 0);
    }

    internal sealed class ProtectiveBox : Component, IScProtectiveBox
    {
        public double Width { get; set; }
        public double Height { get; set; }
        public double Depth { get; set; }
    }

    internal sealed class TaperedHolePlate : Component, ISCTaperedHolePlate
    {
        public double Width { get; set; }
        public double Height { get; set; }
        public double Depth { get; set; }
        public double TaperedHoleX1 { get; set; }
        public double TaperedHoleX2 { get; set; }
        public double TaperedHoleY1 { get; set; }
        public double TaperedHoleY2 { get; set; }
        public double TaperedHoleLength { get; set; }
        public double TaperedHoleDiameter { get; set; }
        public double TaperedHoleAngle { get; set; }
        public double Chamfer { get; set; }
        public double RadiusOfRounding { get; set; }
    }

    internal sealed class Disc : Component, IScDisc
    {
        public int Size { get; set; }
        public double InnerDiameter { get; set; }
        public double OuterDiameter { get; set; }
        public double Thickness { get; set; }
    }

    internal sealed class Nut : Component, IScNut
    {
        public int Size { get; set; }
        public double CornerWidth { get; set; }
        public double WrenchSize { get; set; }
        public double Height { get; set; }
    }

    internal sealed class StraightPart : Component, IScReinforcementBarPartStraight
    {
        public double Diameter { get; set; }
        public bool StainlessSteel { get; set; }
        public double Length { get; set; }
        /// <summary>
        /// The default points along +x, so a straight part built without a direction runs along the
        /// x axis.
        /// </summary>
        public UnitVector2D Direction { get; set; } = new UnitVector2D(new Vector2D(1, 0));
    }

    internal class Bar : Component, IScReinforcementBar
    {
        public EBarType BarType { get; set; }
        /// <summary>
        /// Each bar starts with an empty list of its own, and parts keep the order in which they
        /// are added.
        /// </summary>
        public List<IScReinforcmentBarPart> BarParts { get; set; } = new List<IScReinforcmentBarPart>();
    }

    internal sealed class ShearBar : Bar, IScShearReinforcementBar { }

    internal sealed class TensionBar : Bar, IScTensionBar
    {
        /// <summary>
        /// The two nuts and the disc stay null until a test sets them.
        /// </summary>
        public IScNut Nut1 { get; set; }
        public IScDisc Disc1 { get; set; }
        public IScNut Nut2 { get; set; }
    }

    internal sealed class ScGraphicElement : IScGraphicElement
    {
        /// <summary>
        /// BaseInfo is always null. Items has no setter, so callers add to the list that is already
        /// there.
        /// </summary>
        public IBaseInfo BaseInfo => null;
        public List<IGraphicItem> Items { get; } = new List<IGraphicItem>();
    }
}
