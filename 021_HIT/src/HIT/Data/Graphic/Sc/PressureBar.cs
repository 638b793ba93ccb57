/*
 * Describes a pressure bar by bar type, bar parts, start position, and the nut and disc mounted on
 * it.
 */
using System;
using System.Collections.Generic;
using HIT.Contract.Sc;

namespace HIT.Data.Graphic.Sc
{
    public class PressureBar : IScPressureBar, ICloneable
    {
        public IScNut Nut { get; set; }
        public IScDisc Disc { get; set; }
        public EBarType BarType { get; set; }
        public List<IScReinforcmentBarPart> BarParts { get; set; } = new List<IScReinforcmentBarPart>();
        /// <summary>
        /// No initializer, so it is null until assigned.
        /// </summary>
        public IScComponentPosition StartPosition { get; set; }

        object ICloneable.Clone()
        {
            return Clone();
        }

        /// <summary>
        /// Nut and Disc are cloned and must be Nut and Disc instances. BarParts and StartPosition
        /// are shared, so editing one bar's part list edits the other's.
        /// </summary>
        public PressureBar Clone()
        {
            return new PressureBar()
            {
                BarType       = BarType,
                BarParts      = BarParts,
                StartPosition = StartPosition,
                Nut           = ((Nut)Nut).Clone(),
                Disc          = ((Disc)Disc).Clone()
            };
        }
    }
}
