/*
 * Holds one capacity band: a start-to-end span, a min-max value range and the legend number shown
 * on it.
 */
namespace HIT.Printing.Fem
{
    public sealed class ElementCapacity : IElementCapacity
    {
        public ElementCapacity() { }
        public double Start { get; set; }
        public double End { get; set; }
        public double Min { get; set; }
        public double Max { get; set; }
        public int LegendNumber { get; set; }
    }

}
