/*
 * Describes a tension bar by bar type, bar parts and start position, with two nuts and one disc
 * mounted on it.
 */
using System;
using System.Collections.Generic;
using HIT.Contract.Sc;

namespace HIT.Data.Graphic.Sc
{
    public class TensionBar : IScTensionBar, ICloneable
    {
        public EBarType BarType { get; set; }
        public List<IScReinforcmentBarPart> BarParts { get; set; } = new List<IScReinforcmentBarPart>();
        public IScComponentPosition StartPosition { get; set; }
        public IScNut Nut1 { get; set; }
        public IScDisc Disc1 { get; set; }
        public IScNut Nut2 { get; set; }

        object ICloneable.Clone()
        {
            return Clone();
        }

        /// <summary>
        /// Nut1, Nut2 and Disc1 must be set and must be Nut and Disc instances, or the casts or
        /// Clone calls throw. They are cloned, so the copy owns its own nuts and disc. BarParts and
        /// StartPosition are shared with the original.
        /// </summary>
        public TensionBar Clone()
        {
            return new TensionBar()
            {
                BarType       = BarType,
                BarParts      = BarParts,
                StartPosition = StartPosition,
                Nut1          = ((Nut)Nut1).Clone(),
                Nut2          = ((Nut)Nut2).Clone(),
                Disc1         = ((Disc)Disc1).Clone()
            };
        }
    }
}
