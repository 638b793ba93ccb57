/*
 * Base for legend entries that count elements of one type. The constructor counts the first
 * element and takes its type, each Add counts one more, and subclasses build the marking text.
 */
using SellaVia.Measurement;
using HIT.Contract;

namespace HIT.Printing.Fem
{
    internal abstract class ElementLegendBase : IElementLegend
    {
        protected int m_Count;
        public IMeasurementSettings Units { get; set; } = new MeasurementSettings();
        public ElementLegendBase(IHit2Element element)
        {
            m_Count = 1;
            Type = element.Type;
        }
        public string Position { get; internal set; }
        public string Type { get; }
        public abstract string Marking { get; }
        public virtual void Add(IHit2Element element) => m_Count++;
    }
}
