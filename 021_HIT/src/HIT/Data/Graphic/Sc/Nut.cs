/*
 * Holds a nut's size, corner width, wrench size, height and start position, and copies them
 * through Clone.
 */
using System;
using HIT.Contract.Sc;

namespace HIT.Data.Graphic.Sc
{
    public class Nut : IScNut, ICloneable
    {
        public int    Size { get; set; }
        public double CornerWidth { get; set; }
        public double WrenchSize { get; set; }
        public double Height { get; set; }

        object ICloneable.Clone()
        {
            return Clone();
        }

        /// <summary>
        /// The copy shares the StartPosition object. Editing its coordinates moves both nuts, while
        /// assigning a new position to one leaves the other alone.
        /// </summary>
        public Nut Clone()
        {
            return new Nut
            {
                Size          = Size,
                StartPosition = StartPosition,
                CornerWidth   = CornerWidth,
                WrenchSize    = WrenchSize,
                Height        = Height
            };
        }

        public IScComponentPosition StartPosition { get; set; } = new ComponentPosition();
    }
}
