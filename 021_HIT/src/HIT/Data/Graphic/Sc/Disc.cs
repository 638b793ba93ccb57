/*
 * Holds a disc's size, inner and outer diameter, thickness and start position, and copies them
 * through Clone.
 */
using System;
using HIT.Contract.Sc;

namespace HIT.Data.Graphic.Sc
{
    public class Disc : IScDisc, ICloneable
    {
        public int    Size { get; set; }
        public double InnerDiameter { get; set; }
        public double OuterDiameter { get; set; }
        public double Thickness { get; set; }

        object ICloneable.Clone()
        {
            return Clone();
        }

        /// <summary>
        /// The copy shares the StartPosition object. Changing that object's coordinates moves both
        /// discs, while assigning a new position to one does not.
        /// </summary>
        public Disc Clone()
        {
            return new Disc
            {
                Size          = Size,
                StartPosition = StartPosition,
                InnerDiameter = InnerDiameter,
                OuterDiameter = OuterDiameter,
                Thickness     = Thickness
            };
        }

        /// <summary>
        /// Starts as a new ComponentPosition, so a new disc never has a null position.
        /// </summary>
        public IScComponentPosition StartPosition { get; set; } = new ComponentPosition();
    }
}
