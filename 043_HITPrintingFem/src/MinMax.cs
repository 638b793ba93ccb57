/*
 * Creates min-max pairs. One overload stores the given values as they are, and the other wraps two
 * raw doubles in measurements of one unit. Only this assembly can construct the pair class.
 */
using SellaVia.Measurement;

namespace HIT.Printing.Fem
{
    public static class MinMax
    {
        public static IMinMax<T> Create<T>(T min, T max) => new MinMax<T> { Min = min, Max = max };

        public static IMinMax<T> Create<T>(double min, double max, MeasurementUnit<T> unit) where T : MeasurementBase, new()
            => new MinMax<T>
            {
                Min = MeasurementBase<T, MeasurementUnit<T>>.Create(min, unit),
                Max = MeasurementBase<T, MeasurementUnit<T>>.Create(max, unit)
            };

    }

    internal class MinMax<T> : IMinMax<T>
    {
        internal MinMax() { }

        public T Min { get; set; }
        public T Max { get; set; }
    }
}
