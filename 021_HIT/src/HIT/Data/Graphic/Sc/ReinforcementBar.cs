/*
 * Describes a reinforcement bar by its bar type, a list of bar parts and a start position.
 */
using System;
using System.Collections.Generic;
using HIT.Contract.Sc;

namespace HIT.Data.Graphic.Sc
{
    public class ReinforcementBar : IScReinforcementBar, ICloneable
    {
        public EBarType BarType { get; set; }
        /// <summary>
        /// No initializer, so it is null until assigned.
        /// </summary>
        public List<IScReinforcmentBarPart> BarParts { get; set; }
        public IScComponentPosition StartPosition { get; set; }

        object ICloneable.Clone()
        {
            return Clone();
        }

        /// <summary>
        /// Shallow copy: the clone shares the BarParts list and the StartPosition object with the
        /// original.
        /// </summary>
        public ReinforcementBar Clone()
        {
            return new ReinforcementBar
            {
                BarType       = BarType,
                BarParts      = BarParts,
                StartPosition = StartPosition
            };
        }
    }
}
