/*
 * Query helpers over the resistance models: exact-match lookups that return the first hit or null,
 * a ranked list of concretes no stiffer than a named one, and filter and sort pairs for the plain
 * and fallback resistance tables. The resistance Find and OrderDefault methods return unexecuted
 * queries that can be chained before enumerating, and the association paths become joins in SQL.
 */
namespace HIT.Data.Models.Resistance
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using HIT.Data.Models.Resistance.HT;
    using HIT.Data.Models.Resistance.SC;
    using LinqToDB;
    using LinqToDB.Data;
    using LinqToDB.Mapping;

    public static class TableExtensions
    {
        /// <summary>
        /// Parallel and Perpendicular must match exactly, so a value that differs in its last digit
        /// finds nothing and null is returned.
        /// </summary>
        public static ResistanceHorizontal Find(this ITable<ResistanceHorizontal> table, double parallel, double perpendicular)
            => table.FirstOrDefault(t => t.Parallel == parallel && t.Perpendicular == perpendicular);

        /// <summary>
        /// LoadWith fills Properties and Concrete on the returned row, so they can be read without
        /// a further query. Returns null when no row has that type and concrete name.
        /// </summary>
        public static HT.Resistance Find(this IDataContext connection, int type, string concrete)
            => connection.GetTable<HT.Resistance>().LoadWith(r => r.Properties).LoadWith(r => r.Concrete).FirstOrDefault(t => t.Properties.Type == type && t.Concrete.Name == concrete);

        public static ConcreteCoverHeight Find(this ITable<ConcreteCoverHeight> table, double elementHeight, double concreteCover)
            => table.FirstOrDefault(t => t.ElementHeight == elementHeight && t.ConcreteCover == concreteCover);

        public static IEnumerable<Concrete> FindConcretesDesc(this IQueryable<Concrete> table, string concreteName)
        {
            // Runs at once and throws if two grades share the name, which the unique key allows as
            // long as their EModul differs.
            var concrete = table.SingleOrDefault(c => c.Name == concreteName);

            if (concrete == null)
                throw new ArgumentException("Schlechter Beton", nameof(concreteName));

            // A deferred query of every grade with an EModul no higher than the named one,
            // stiffest first. For example, with grades at 25000, 30000 and 33000 and the 30000
            // grade named, it yields 30000 and then 25000.
            return table.Where(c => c.EModul <= concrete.EModul).OrderByDescending(c => c.EModul);
        }

        /// <summary>
        /// All five arguments must match exactly, reached through joins over ElementHeight,
        /// BarDiameter, Properties and MainType.
        /// </summary>
        public static IQueryable<Resistance> Find(this ITable<Resistance> table, string mainType, string insulatingWidthName, string concreteName, double height, double length)
            => table.Where(r =>
                    r.Height.Diameter.Properties.MainType.Name == mainType &&
                    r.Height.Diameter.Properties.InsulatingWidthName == insulatingWidthName &&
                    r.Concrete.Name == concreteName &&
                    r.Height.Height == height &&
                    r.Height.Diameter.Properties.Length == length);

        /// <summary>
        /// Sort keys in order: concrete name as text, main type name, total bars CSB+TB+SB, CSB,
        /// TB, SB, diameter sum QsD+ZsD, QsD, ZsD, and height. For example, counts 2,4,4 (sum 10)
        /// come before 0,6,6 (sum 12).
        /// </summary>
        public static IOrderedQueryable<Resistance> OrderDefault(this IQueryable<Resistance> source)
            => source.OrderBy(r => r.Concrete.Name)
                .ThenBy(r => r.Height.Diameter.Properties.MainType.Name)
                .ThenBy(r => r.Height.Diameter.Properties.CSB + r.Height.Diameter.Properties.TB + r.Height.Diameter.Properties.SB)
                .ThenBy(r => r.Height.Diameter.Properties.CSB)
                .ThenBy(r => r.Height.Diameter.Properties.TB)
                .ThenBy(r => r.Height.Diameter.Properties.SB)
                .ThenBy(r => r.Height.Diameter.QsD + r.Height.Diameter.ZsD)
                .ThenBy(r => r.Height.Diameter.QsD)
                .ThenBy(r => r.Height.Diameter.ZsD)
                .ThenBy(r => r.Height.Height);


        /// <summary>
        /// Applies the same filter as the Resistance overload to the fallback table.
        /// </summary>
        public static IQueryable<FallbackResistance> Find(this ITable<FallbackResistance> table, string mainType, string insulatingWidthName, string concreteName, double height, double length)
            => table.Where(r =>
                    r.Height.Diameter.Properties.MainType.Name == mainType &&
                    r.Height.Diameter.Properties.InsulatingWidthName == insulatingWidthName &&
                    r.Concrete.Name == concreteName &&
                    r.Height.Height == height &&
                    r.Height.Diameter.Properties.Length == length);

        /// <summary>
        /// These keys match the Resistance ordering exactly. Changing one without the other makes
        /// the two lists sort differently.
        /// </summary>
        public static IOrderedQueryable<FallbackResistance> OrderDefault(this IQueryable<FallbackResistance> source)
            => source.OrderBy(r => r.Concrete.Name)
                .ThenBy(r => r.Height.Diameter.Properties.MainType.Name)
                .ThenBy(r => r.Height.Diameter.Properties.CSB + r.Height.Diameter.Properties.TB + r.Height.Diameter.Properties.SB)
                .ThenBy(r => r.Height.Diameter.Properties.CSB)
                .ThenBy(r => r.Height.Diameter.Properties.TB)
                .ThenBy(r => r.Height.Diameter.Properties.SB)
                .ThenBy(r => r.Height.Diameter.QsD + r.Height.Diameter.ZsD)
                .ThenBy(r => r.Height.Diameter.QsD)
                .ThenBy(r => r.Height.Diameter.ZsD)
                .ThenBy(r => r.Height.Height);
    }
}
