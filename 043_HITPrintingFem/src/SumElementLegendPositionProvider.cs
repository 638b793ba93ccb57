/*
 * Looks up the legend position of an element in a list of summary elements.
 */
using System.Collections.Generic;
using System.Linq;
using HIT.Contract;

namespace HIT.Printing.Fem
{
    internal sealed class SumElementLegendPositionProvider : IElementLegendPositionProvider
    {
        private readonly IEnumerable<IHitSumElements> m_sumElements;
        public SumElementLegendPositionProvider(IEnumerable<IHitSumElements> sumElements)
        {
            m_sumElements = sumElements;
        }
        public string GetPosition(IHitElement element)
        {
            // The first summary element with the same type wins, and no match returns an empty
            // string rather than null; the sequence is searched again on each call.
            var sumEle = m_sumElements.FirstOrDefault(sumElement => sumElement.Type == element.Type);
            return sumEle is null ? string.Empty : sumEle.Position;
        }
    }
}
