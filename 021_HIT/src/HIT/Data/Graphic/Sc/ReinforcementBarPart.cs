/*
 * Plain holder for a bar segment's diameter, start position and stainless steel flag.
 */
using HIT.Contract.Sc;

namespace HIT.Data.Graphic.Sc
{
    public class ReinforcementBarPart : IScReinforcmentBarPart
    {
        public double Diameter { get; set; }
        public IScComponentPosition StartPosition { get; set; }
        public bool StainlessSteel { get; set; }
    }
}
