/*
 * Straight segment of a reinforcement bar: a length along a UnitVector2D direction, plus diameter,
 * start position and steel flag.
 */
using HIT.Contract.Sc;
using SellaVia.Math;

namespace HIT.Data.Graphic.Sc
{
    public class ReinforcementBarPartStraight : IScReinforcementBarPartStraight
    {
        public double Length { get; set; }
        public UnitVector2D Direction { get; set; }
        public double Diameter { get; set; }
        public IScComponentPosition StartPosition { get; set; }
        public bool StainlessSteel { get; set; }
    }
}
