/*
 * Pairs an element's base info with the list of graphic items drawn for it.
 */
using System.Collections.Generic;
using System.Linq;
using HIT.Contract;
using HIT.Data.Graphic.Sc.Contracts;

namespace HIT.Data.Graphic.Sc
{
    internal sealed class ScGraphicElement : IScGraphicElement
    {
        public ScGraphicElement(IBaseInfo baseInfo, List<IGraphicItem> items)
        {
            BaseInfo = baseInfo;
            Items = items;
        }

        public IBaseInfo BaseInfo { get; }
        public List<IGraphicItem> Items { get; }

        /// <summary>
        /// ToList copies items into a new list, so later changes to the source sequence do not
        /// reach Items. Null items gives null Items.
        /// </summary>
        public static ScGraphicElement Create(IBaseInfo baseInfo, IEnumerable<IGraphicItem> items)
        {
            return new ScGraphicElement(baseInfo, items?.ToList());
        }
    }
}
