/*
 * Holds a plate's outer dimensions, the placement, length, diameter and angle of its tapered hole,
 * its chamfer and rounding radius, and a start position.
 */
using HIT.Contract.Sc;

namespace HIT.Data.Graphic.Sc
{
    public class TaperedHolePlate : ISCTaperedHolePlate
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
        /// <summary>
        /// Defaults to a new ComponentPosition; ScGraphicElementFactory replaces it with insertion
        /// point 1.
        /// </summary>
        public IScComponentPosition StartPosition { get; set; } = new ComponentPosition();
    }
}
