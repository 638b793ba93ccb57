/*
 * Describes a shear reinforcement bar by bar type, a list of bar parts and a start position.
 */
using System;
using System.Collections.Generic;
using HIT.Contract.Sc;

namespace HIT.Data.Graphic.Sc
{
    public class ShearReinforcementBar : IScShearReinforcementBar, ICloneable
    {
        public List<IScReinforcmentBarPart> BarParts { get; set; } = new List<IScReinforcmentBarPart>();
        public EBarType BarType { get; set; }
        public IScComponentPosition StartPosition { get; set; }

        object ICloneable.Clone()
        {
            return Clone();
        }

        /// <summary>
        /// Shallow copy: the clone shares the BarParts list and the StartPosition object, so adding
        /// a part to one adds it to both.
        /// </summary>
        public ShearReinforcementBar Clone()
        {
            return new ShearReinforcementBar()
            {
                BarType       = BarType,
                BarParts      = BarParts,
                StartPosition = StartPosition
            };
        }
    }
}
