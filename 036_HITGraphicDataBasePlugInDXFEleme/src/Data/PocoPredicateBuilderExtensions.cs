using System;
using HIT.Data.Elements.Poco;

namespace HIT.Data
{
    /// <summary>
    /// Catalogue records as predicate builders, and the element names and load ranges built from them
    /// (the name layout the element-name decoder of HIT.Data.Elements reads: HIT-HP MV-0805-18-100-30).
    /// </summary>
    public static class PocoPredicateBuilderExtensions
    {
        public static PocoPredicateBuilder AsPocoPredicateBuilder(this Hit2Properties properties)
        {
            return new PocoPredicateBuilder
            {
                Prefix = properties.Prefix, InsulatingWidth = properties.InsulatingWidth, MainType = properties.MainType,
                TB = properties.TB, SB = properties.SB, CSB = properties.CSB, Length = properties.Length
            };
        }

        public static PocoPredicateBuilder AsPocoPredicateBuilder(this Hit2Height height)
        {
            var result = height.Diameter.Properties.AsPocoPredicateBuilder();
            result.QsD = height.Diameter.QsD;
            result.ZsD = height.Diameter.ZsD;
            result.ExcludedHalve = height.Diameter.ExcludedHalve;
            result.QuartersExcluded = height.Diameter.QuartersExcluded;
            result.Height = height.Height;
            return result;
        }

        /// <summary>
        /// The two bar counts that name the load range, per metre of element length:
        /// DD tension/shear bars, MD/MV/MVX.. tension bars/compound shear brackets, ZD/ZV.. shear bars/brackets.
        /// </summary>
        public static string GetShortLoadRange1m(this PocoPredicateBuilder values)
        {
            var counts = GetCounts(values);
            double perMetre = 1000d / values.Length.Value;
            return string.Format("{0:00}{1:00}", Math.Ceiling(counts.Item1 * perMetre), Math.Ceiling(counts.Item2 * perMetre));
        }

        /// <summary>
        /// Prefix-width type-counts-height(cm)-length(cm)-cover, with the bar diameter
        /// (DD/Z..: shear bar, M..: tension bar) appended when withDiameter is set. The design code does not change the name.
        /// </summary>
        public static string GetFullElementName(this PocoPredicateBuilder values, bool withDiameter, int concreteCover, string designCode)
        {
            var counts = GetCounts(values);
            string name = string.Format("{0}-{1} {2}-{3:00}{4:00}-{5:0}-{6:000}-{7:00}",
                                        values.Prefix, values.InsulatingWidth, values.MainType, counts.Item1, counts.Item2,
                                        values.Height / 10d, values.Length / 10d, concreteCover);
            if (withDiameter)
            {
                name += string.Format("-{0:00}", values.MainType.StartsWith("M", StringComparison.OrdinalIgnoreCase) ? values.ZsD : values.QsD);
            }
            return name;
        }

        private static Tuple<int, int> GetCounts(PocoPredicateBuilder values)
        {
            string mainType = values.MainType.ToUpperInvariant();
            if (mainType.StartsWith("DD")) return Tuple.Create(values.TB ?? 0, values.SB ?? 0);
            if (mainType.StartsWith("Z")) return Tuple.Create(values.SB ?? 0, values.CSB ?? 0);
            return Tuple.Create(values.TB ?? 0, values.CSB ?? 0);
        }
    }
}
