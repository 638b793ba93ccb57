/*
 * Arc segment of a reinforcement bar. It is given by a radius, start and end values and a rotation
 * direction, besides diameter, start position and steel flag.
 */
using HIT.Contract.Sc;
using HIT.Data.Graphic;

namespace HIT.Data.Graphic.Sc
{
    public class ReinforcementBarPartArc : IScReinforcementBarPartArc
    {
        public double Mx { get; set; }
        public double My { get; set; }
        public double ArcStart { get; set; }
        public double ArcEnd { get; set; }
        public double ArcRadius { get; set; }
        public EMathDirection Rotation { get; set; }
        public double Diameter { get; set; }
        public IScComponentPosition StartPosition { get; set; }
        public bool StainlessSteel { get; set; }
    }
}
