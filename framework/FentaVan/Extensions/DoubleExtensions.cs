/*
 * Tolerance comparisons of doubles, in which the default tolerance of 1e-9 widens each bound so
 * that values differing only by rounding compare as equal or in range.
 */
using System;

namespace FentaVan.Extensions
{
    /// <summary>Comparisons of doubles within a tolerance.</summary>
    public static class DoubleExtensions
    {
        private const double DefaultTolerance = 1e-9;

        public static bool EqualsEx(this double value, double other, double tolerance = DefaultTolerance)
        {
            return Math.Abs(value - other) <= tolerance;
        }

        public static bool IsGreaterOrEqual(this double value, double other, double tolerance = DefaultTolerance)
        {
            // The bound is lowered by the tolerance: 1.0 - 5e-10 counts as greater than or equal
            // to 1.0.
            return value >= other - tolerance;
        }

        public static bool IsLowerOrEqual(this double value, double other, double tolerance = DefaultTolerance)
        {
            return value <= other + tolerance;
        }

        /// <summary>True when the value lies in [min, max], both ends included.</summary>
        public static bool IsBetweenII(this double value, double min, double max, double tolerance = DefaultTolerance)
        {
            // Both ends widen: with tolerance 0.1, 1.05 lies between 0 and 1.
            return value.IsGreaterOrEqual(min, tolerance) && value.IsLowerOrEqual(max, tolerance);
        }
    }
}
