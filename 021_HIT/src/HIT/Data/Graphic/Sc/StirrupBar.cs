/*
 * Describes a stirrup bar by bar type, a list of bar parts and a start position.
 */
using System;
using System.Collections.Generic;
using HIT.Contract.Sc;

namespace HIT.Data.Graphic.Sc
{
    public class StirrupBar : IScStirrupBar, ICloneable
    {
        public List<IScReinforcmentBarPart> BarParts { get; set; } = new List<IScReinforcmentBarPart>();
        public IScComponentPosition StartPosition { get; set; }
        public EBarType BarType { get; set; }

        object ICloneable.Clone()
        {
            return Clone();
        }

        /// <summary>
        /// Shallow copy: the BarParts list and the StartPosition object are shared, so a part added
        /// to one bar appears in both.
        /// </summary>
        public StirrupBar Clone()
        {
            return new StirrupBar()
            {
                BarType       = BarType,
                BarParts      = BarParts,
                StartPosition = StartPosition
            };
        }
    }
}
