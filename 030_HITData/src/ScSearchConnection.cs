/*
 * Answers SC resistance searches against a SQLite database through LinqToDB, with the class itself
 * acting as the connection. Section-A searches run a query delegate from the assignment query
 * provider and map each hit through the resistance factory. Section-B searches first load and
 * filter assignments in the database, then interpolate each one in memory. They keep only those
 * whose interpolated moments cover the design moments. Rows of main type SZV skip interpolation
 * and are returned with their B4 section only when both design moments are near zero.
 */
namespace HIT.Data
{
    using HIT.Contract;
    using HIT.Data.Models.Resistance.SC;
    using HIT.Data.Query.Sc;
    using LinqToDB;
    using LinqToDB.Data;
    using LinqToDB.DataProvider.SQLite;
    using System.Collections.Generic;
    using System.Data;
    using System.Linq;
    using System;

    internal sealed class ScSearchConnection : DataConnection, IScSearch
    {
        /// <summary>
        /// Both constructors assign the uncompiled provider, whose QuerySectionA delegate is called
        /// with this connection.
        /// </summary>
        private readonly IAssignmentQueryProvider m_queryProvider;

        public ScSearchConnection(string connectionString)
            : base(SQLiteTools.GetDataProvider(SQLiteProvider.System), connectionString)
        {
            this.m_queryProvider = AssignmentQueryProvider.UncompiledProvider;
        }

        /// <summary>
        /// The connection must be a DbConnection, or the cast throws InvalidCastException.
        /// </summary>
        public ScSearchConnection(IDbConnection connection)
            : base(SQLiteTools.GetDataProvider(SQLiteProvider.System), (System.Data.Common.DbConnection)connection)
        {
            this.m_queryProvider = AssignmentQueryProvider.UncompiledProvider;
        }

        /// <summary>
        /// A single factory per connection, shared by both search methods.
        /// </summary>
        private HitScResistanceFactory ElementFactory { get; } = new HitScResistanceFactory();

        public IEnumerable<IHitScResistance> GetResistanceBySectionAOnly(double height, string concreteName, EInsulatingWidth insulatingWidth, double ved, double med_minus, double med_plus)
        {
            var elementQueryParameter = new ElementQueryParameter
            {
                InsulatingWidth = insulatingWidth,
                Height = height,
                Concrete = concreteName,
            };

            var resistanceQueryParameter = new ResistanceQueryParameter
            {
                Ved = ved,
                Med_Minus = med_minus,
                Med_Plus = med_plus,
            };

            var querySectionA = this.m_queryProvider.QuerySectionA;

            // ToList runs the query at once, so the results are materialized while this connection
            // is open.
            return querySectionA(this, elementQueryParameter, resistanceQueryParameter)
                .Select(a => this.ElementFactory.CreateFromAssignment_SectionA(a))
                .ToList();
        }

        public IEnumerable<IHitScResistance> GetResistanceBySectionBOnly(double height, string concreteName, EInsulatingWidth insulatingWidth, double ved, double med_minus, double med_plus)
        {
            var interpolationFactory = new ScResistanceSectionInterpolationFactory();

            // LoadWith fetches the four related rows along with each assignment. The stored height
            // is the requested height minus 67 for thread 16 or minus 72 for thread 22. For
            // example, a height of 200 matches a stored 133 or 128, and other thread sizes never
            // match.
            var assignments = this.GetTable<ResistanceAssignment>()
                .LoadWith(a => a.Properties)
                .LoadWith(a => a.SectionA)
                .LoadWith(a => a.SectionB1)
                .LoadWith(a => a.SectionB4)
                .Where(a =>
                    a.Concrete == concreteName
                    && a.Properties.InsulatingWidth == insulatingWidth
                    && ((a.Properties.MountingThread == 16.0 && a.Height == height - 67) || (a.Properties.MountingThread == 22.0 && a.Height == height - 72))
                    && a.SectionB4.Vrd >= ved)
                .ToList();

            // This query is lazy and runs only when the union below is enumerated. A row stays if
            // its minus moment is at most med_minus and its plus moment is at least med_plus.
            var interpolatedResistances = assignments
                .Where(a => a.Properties.MainType != "SZV")
                .Select(a => new { a = a, interpolation = interpolationFactory.Interpolate(a, ved, med_plus, med_minus) })
                .Where(a => a.interpolation != null)
                .Where(a => a.interpolation.Mrd_Minus <= med_minus && a.interpolation.Mrd_Plus >= med_plus)
                .Select(a => this.ElementFactory.CreateFromAssignment(a.a, a.interpolation));

            // Union drops duplicates by the resistances' equality, and ToList evaluates both parts
            // before the method returns.
            return
                assignments.Where(a => a.Properties.MainType == "SZV" && Math.Abs(med_minus) < 0.001 && Math.Abs(med_plus) < 0.001)
                .Select(a => this.ElementFactory.CreateFromAssignment(a, a.SectionB4))
                .Union(interpolatedResistances)
                .ToList();
        }
    }
}
