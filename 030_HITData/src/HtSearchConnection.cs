/*
 * Searches HT resistance rows by insulation width, concrete and horizontal loads, and can also
 * require a bending moment at a given element height and concrete cover. It returns flat
 * HitHtResistance records. The check for the HT table runs once per instance and returns an empty
 * result when the table is missing. The concrete name is first replaced by a matching concrete
 * that has HT rows. Horizontal capacity is then filtered in the database against absolute load
 * values, and moment capacity is filtered in memory.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Linq;
using HIT.Contract;
using HIT.Data.Conversation;
using HIT.Data.Models.Resistance;
using HIT.Data.Models.Resistance.HT;
using LinqToDB;
using LinqToDB.Data;
using LinqToDB.DataProvider.SQLite;
using Resistance = HIT.Data.Models.Resistance.HT.Resistance;

namespace HIT.Data
{
    public sealed class HtSearchConnection : DataConnection, IHtSearch
    {
        /// <summary>
        /// Erstellt eine neue Instanz der Klasse <see cref="HtSearchConnection"/>.
        /// </summary>
        /// <param name="connectionString">Connection String zur Datenbank</param>
        public HtSearchConnection(string connectionString)
            : base(SQLiteTools.GetDataProvider(SQLiteProvider.System), connectionString)
        {
            // The table lookup is deferred, so it opens its extra connection only on the first
            // GetResistances call and caches the result for the lifetime of the instance.
            HasHtTables = new Lazy<bool>(HtTablesExist);
        }

        private Lazy<bool> HasHtTables { get; }

        /// <summary>
        /// Sucht nach Bemessungswiderständen von Horizontaltrennern mit gegebenen Randbedingungen
        /// </summary>
        /// <param name="insulatingWidth">Dämmstoffdicke des HIT</param>
        /// <param name="concrete">Name des verwendeten Betons</param>
        /// <param name="elementHeight">Bauteildicke</param>
        /// <param name="concreteCover">Betondeckung</param>
        /// <param name="hrdParallel">Parallele Belastung</param>
        /// <param name="hrdPerpendicular">Senkrechte Belastung</param>
        /// <param name="mrd">Biegemoment</param>
        public IEnumerable<IHitHtResistance> GetResistances(EInsulatingWidth insulatingWidth, string concrete, double elementHeight, double concreteCover, double hrdParallel, double hrdPerpendicular, double mrd)
        {
            // A missing HT table yields an empty sequence instead of a query error.
            if (!HasHtTables.Value)
                return Enumerable.Empty<IHitHtResistance>();

            // Beton holen
            concrete = GetConcreteLower(concrete);

            // Effizentes Abfragen
            // https://linq2db.github.io/articles/performance/LoadWithOptimization.html

            IEnumerable<Resistance> query = this.GetTable<Resistance>()
                        .LoadWith(o => o.Properties)
                        .LoadWith(o => o.Concrete)
                        .LoadWith(o => o.Horizontal)
                        .LoadWith(o => o.MomentGroup)
                        .LoadWith(o => o.MomentGroup.First().Moment)
                        .LoadWith(o => o.MomentGroup.First().Moment.Height)
                        .Where(r => r.Properties.InsulatingWidthName == insulatingWidth.ToString())
                        .Where(r => r.Concrete.Name == concrete)
                        .Where(r => r.Horizontal.Parallel >= Math.Abs(hrdParallel) && r.Horizontal.Perpendicular >=
                                    Math.Abs(hrdPerpendicular));

            // A zero mrd means there is no moment demand: no moment filter runs and MRd stays 0 in
            // the results.
            if (mrd != 0)
            {
                // Rows are materialized first and filtered in memory. A row is kept if any of its
                // moment groups has exactly equal height and cover and a Moment of at least |mrd|;
                // for example, mrd -12 needs at least 12.
                query = query.ToList().Where(r => r.MomentGroup.Any(momentAssoziation =>
                    momentAssoziation.Moment.Height.ElementHeight == elementHeight &&
                    momentAssoziation.Moment.Height.ConcreteCover == concreteCover &&
                    momentAssoziation.Moment.Moment >= Math.Abs(mrd)));
            }

            return query.ToList().ConvertAll(r =>
            {
                // The name has the form HIT-{insulation width name} HT{type}; for example, width
                // name W and type 2 give "HIT-W HT2".
                var result = new HitHtResistance
                {
                    ElementName = $"HIT-{r.Properties.InsulatingWidthName} HT{r.Properties.Type}",
                    Type = r.Properties.Type,
                    Width = r.Properties.Width,
                    HRdParallel = r.Horizontal.Parallel,
                    HRdPerpendicular = r.Horizontal.Perpendicular
                };

                if (mrd != 0 && r.MomentGroup.Any())
                {
                    // Single picks the group by height and cover only. The filter above guarantees
                    // at least one match, but two groups with the same height and cover make it
                    // throw InvalidOperationException.
                    result.MRd = r.MomentGroup.Single(mg =>
                                                          mg.Moment.Height.ElementHeight == elementHeight &&
                                                          mg.Moment.Height.ConcreteCover == concreteCover)
                                  .Moment.Moment;
                }

                return result;
            });
        }

        /// <summary>
        /// Returns the name of the first concrete from FindConcretesDesc that has HT resistances.
        /// When none does, the input name is returned unchanged and simply matches nothing later.
        /// </summary>
        private string GetConcreteLower(string concreteName)
        {
            var concrete = concreteName;

            var concretes = this.GetTable<Concrete>()
                            .LoadWith(c => c.HtResistances)
                            .FindConcretesDesc(concreteName)
                            .Where(c => c.HtResistances.Any());

            if (concretes.Any())
                concrete = concretes.First().Name;

            return concrete;
        }

        private bool HtTablesExist()
        {
            var tablesExists = false;
            // Opens a separate JetOleDb connection with this instance's connection string just for
            // the table-name check, and disposes it afterwards.
            using (var connection = new JetOleDb.OleDbConnection(ConnectionString))
            {
                // Compares the user table names with the table name mapped for the HT Resistance
                // entity.
                tablesExists = connection.GetUserTableNames()
                                         .Contains(DataProvider.MappingSchema
                                                               .GetEntityDescriptor(typeof(Resistance)).TableName);
            }

            return tablesExists;
        }
    }

    [DebuggerDisplay("{ElementName}")]
    internal sealed class HitHtResistance : IHitHtResistance
    {
        public string ElementName { get; set; }

        public int Type { get; set; }

        public double Width { get; set; }

        public double HRdParallel { get; set; }

        public double HRdPerpendicular { get; set; }

        /// <summary>
        /// Stays 0 unless a nonzero mrd was requested.
        /// </summary>
        public double MRd { get; set; }
    }
}
