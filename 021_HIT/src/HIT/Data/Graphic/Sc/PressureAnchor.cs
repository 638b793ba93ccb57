/*
 * Describes a pressure anchor by bar and head dimensions, the nut and disc mounted on it, and a
 * start position.
 */
using System;
using HIT.Contract.Sc;

namespace HIT.Data.Graphic.Sc
{
    public class PressureAnchor : IScPressureAnchor, ICloneable
    {
        public double Length { get; set; }
        public double TreadLength { get; set; }
        public double BarDiameter { get; set; }
        public double HeadLength { get; set; }
        public double HeadWidth { get; set; }
        public double HeadDepth { get; set; }
        public IScNut Nut { get; set; }
        public IScDisc Disc { get; set; }

        object ICloneable.Clone()
        {
            return Clone();
        }

        /// <summary>
        /// Nut and Disc must be set and must be Nut and Disc instances, or the casts or Clone calls
        /// throw. They are cloned, so the copy owns its own nut and disc. StartPosition is not
        /// copied; the clone starts from a new ComponentPosition.
        /// </summary>
        public PressureAnchor Clone()
        {
            return new PressureAnchor()
            {
                Length      = Length,
                TreadLength = TreadLength,
                BarDiameter = BarDiameter,
                HeadLength  = HeadLength,
                HeadWidth   = HeadWidth,
                HeadDepth   = HeadDepth,
                Nut         = ((Nut)Nut).Clone(),
                Disc        = ((Disc)Disc).Clone()
            };
        }

        public IScComponentPosition StartPosition { get; set; } = new ComponentPosition();
    }
}
