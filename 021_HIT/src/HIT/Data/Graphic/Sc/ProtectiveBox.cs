/*
 * Plain holder for a box's width, height and depth, and its start position, which is null until
 * assigned.
 */
using HIT.Contract.Sc;

namespace HIT.Data.Graphic.Sc
{
    public class ProtectiveBox : IScProtectiveBox
    {
        public double Width { get; set; }
        public double Height { get; set; }
        public double Depth { get; set; }
        public IScComponentPosition StartPosition { get; set; }
    }
}
