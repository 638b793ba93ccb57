using System.Collections.Generic;
using System.Data;
using System.Linq;
using HIT.Contract;
using HIT.Data.Expressions;
using HIT.Data.Models.Resistance;
using HIT.Data.Query;
using LinqToDB;
using LinqToDB.Data;
using LinqToDB.DataProvider.SQLite;

namespace HIT.Data
{
    /// <summary>
    /// Represents an interface to the HIT resistance database.
    /// </summary>
    public sealed partial class HitSearchConnection : DataConnection, IHitSearch
    {
        /// <summary>
        /// Upper limit on utilisation, passed to every resistance query.
        /// </summary>
        private const double m_maximumUtilization = 1.301;

        private ResistanceExpressionBuilder ExpressionBuilder { get; } =
            new ResistanceExpressionBuilder();

        private HitElementWithResistanceFactory ElementFactory { get; } =
            new HitElementWithResistanceFactory();

        private readonly IResistanceQueryProvider queryProvider;

        public HitSearchConnection(string connectionString)
            : base(SQLiteTools.GetDataProvider(SQLiteProvider.System), connectionString)
        {
            // Both constructors use the uncompiled query provider.
            queryProvider = ResistanceQueryProvider.UncompiledProvider;
        }

        public HitSearchConnection(IDbConnection connection)
            : base(SQLiteTools.GetDataProvider(SQLiteProvider.System), (System.Data.Common.DbConnection)connection)
        {
            queryProvider = ResistanceQueryProvider.UncompiledProvider;
        }

        /// <summary>
        /// Gets a collection of resistances from all possible combinations.
        /// </summary>
        /// <param name="concreteName">Name of the concrete.</param>
        /// <param name="height">Element height.</param>
        /// <param name="length">Line length in mm.</param>
        /// <param name="m1">Bending normaly to x axis of element.</param>
        /// <param name="m2">Bending normaly to y axis of element.</param>
        /// <param name="maintype">Maintypes</param>
        /// <param name="v1">Shear normaly to x axis of element.</param>
        /// <param name="v2">Shear normaly to y axis of element.</param>
        public IEnumerable<IHitElementWithResistance> GetResistances(string concreteName, double height, double length, double m1, double m2, double v1,
                                                                     double v2, params string[] maintype)
        {
            // we load all possible combination of elemnts for our request
            var resistanceTable = this.GetTable<Resistance>()
                                  .LoadWith(r => r.Concrete)
                                  .LoadWith(r => r.Height)
                                  .LoadWith(r => r.Height.Diameter)
                                  .LoadWith(r => r.Height.Diameter.Properties)
                                  .LoadWith(r => r.Height.Diameter.Properties.InsulatingWidth)
                                  .LoadWith(r => r.Height.Diameter.Properties.MainType);

            // Stays null if QueryConcretes returns no concrete, so callers may receive null rather
            // than an empty sequence.
            IEnumerable<HitElementWithResistance> query = null;

            // Concretes are tried in the order QueryConcretes returns them. The first concrete
            // that yields any match ends the search.
            foreach (var concrete in QueryConcretes(concreteName))
            {
                var predicate = ExpressionBuilder.HeightLengthConcrete(height, length, concrete.Name);
                predicate = predicate.AndAlso(ExpressionBuilder.IsMainType(maintype));
                predicate = predicate.AndAlso(ExpressionBuilder.Resistance(m1, m2, v1, v2));

                //Start > select the first suitable element, which is small as possible
                query = resistanceTable.Where(predicate)
                                       .OrderBy(r => r.Concrete.Name)
                                       .ThenBy(r => r.Height.Diameter.Properties.MainType.Name)
                                       .ThenBy(r => r.Height.Diameter.Properties.CSB + r.Height.Diameter.Properties.TB +
                                                    r.Height.Diameter.Properties.SB)
                                       .ThenBy(r => r.Height.Diameter.Properties.CSB)
                                       .ThenBy(r => r.Height.Diameter.Properties.TB)
                                       .ThenBy(r => r.Height.Diameter.Properties.SB)
                                       .ThenBy(r => r.Height.Diameter.QsD + r.Height.Diameter.ZsD)
                                       .ThenBy(r => r.Height.Diameter.QsD)
                                       .ThenBy(r => r.Height.Diameter.ZsD)
                                       .ThenBy(r => r.Height.Height)
                                       .Select(r => ElementFactory.CreateFromResistance(r, null))
                                       .ToList();

                // ToList has already run the query, so this check does not hit the database again.
                if (query.Any()) break;
            }

            return query;
        }

        /// <summary>
        /// Gets a collection of matching MVX HIT elements of a specific concrete and insulationsthickness.
        /// This query looks for grandly element adequacy.
        /// </summary>
        /// <param name="concreteName">Name of the concrete.</param>
        /// <param name="insulatingWidth">Width of the insulation.</param>
        /// <param name="height">Concrete height.</param>
        /// <param name="length">Line length.</param>
        /// <param name="m1">Resistance moment.</param>
        /// <param name="m2">Resistance moment.</param>
        /// <param name="v1">Resistance shear force.</param>
        /// <param name="v2">Resistance shear force.</param>
        public IEnumerable<IHitElementWithResistance> GetResistancesMvx(string concreteName, EInsulatingWidth insulatingWidth, double height, double length, double m1, double m2,
                                                                        double v1, double v2)
        {
            // searching for a matching element
            IQueryable<IHitElementWithResistance> query = null;

            // Same concrete fallback loop as above. The result stays null if there are no
            // concretes.
            foreach (var concrete in QueryConcretes(concreteName))
            {
                var parameter = new ElementQueryParameter
                {
                    MainType = "MVX",
                    InsulatingWidthName = insulatingWidth.ToString(),
                    Concrete = concrete.Name,
                    Height = height,
                    Length = length
                };

                var resistance = new ResistanceQueryParameter
                {
                    M1 = m1,
                    M2 = m2,
                    V1 = v1,
                    V2 = v2,
                    MaximumUtilization = m_maximumUtilization
                };

                // The query is deferred. Any() runs it once, and the caller runs it again on
                // enumeration.
                query = queryProvider
                                  .MvxQuery(this, parameter, resistance)
                                  .Select(r => ElementFactory.CreateFromResistance(r, null));

                if (query.Any()) break;
            }

            return query;
        }

        /// <summary>
        /// Gets a collection of matching MVXL HIT elements of a specific concrete and insulationsthickness.
        /// This query looks for grandly element adequacy.
        /// </summary>
        /// <param name="concreteName">Name of the concrete.</param>
        /// <param name="insulatingWidth">Width of the insulation.</param>
        /// <param name="height">Concrete height.</param>
        /// <param name="length">Line length.</param>
        /// <param name="m1">Resistance moment.</param>
        /// <param name="m2">Resistance moment.</param>
        /// <param name="v1">Resistance shear force.</param>
        /// <param name="v2">Resistance shear force.</param>
        public IEnumerable<IHitElementWithResistance> GetResistancesMvxl(string concreteName, EInsulatingWidth insulatingWidth, double height, double length, double m1, double m2,
                                                                         double v1, double v2)
        {
            // searching for a matching element
            IEnumerable<IHitElementWithResistance> query = null;

            // MVXL uses the same query as MVX. Only the main type in the parameter differs.
            foreach (var concrete in QueryConcretes(concreteName))
            {
                var parameter = new ElementQueryParameter
                {
                    MainType = "MVXL",
                    InsulatingWidthName = insulatingWidth.ToString(),
                    Concrete = concrete.Name,
                    Height = height,
                    Length = length
                };

                var resistance = new ResistanceQueryParameter
                {
                    M1 = m1,
                    M2 = m2,
                    V1 = v1,
                    V2 = v2,
                    MaximumUtilization = m_maximumUtilization
                };

                // Deferred like the MVX query, so it is executed again when the caller enumerates
                // it.
                query = queryProvider
                        .MvxQuery(this, parameter, resistance)
                        .Select(r => ElementFactory.CreateFromResistance(r, null));

                if (query.Any()) break;
            }

            return query;
        }

        /// <summary>
        /// Gets a collection of matching ZVX HIT elements of a specific concrete and insulationsthickness.
        /// This query looks for the smallest element to fill the resistance exactly.
        /// </summary>
        /// <param name="concreteName">Name of the concrete.</param>
        /// <param name="insulatingWidth">Width of the insulation.</param>
        /// <param name="height">Concrete height.</param>
        /// <param name="length">Line length.</param>
        /// <param name="m">Minimum moment.</param>
        /// <param name="q">Minimum shear force.</param>
        /// <param name="checkFallbackResistance">Ob Fallback-Widerstände gesucht werden sollen.</param>
        public IEnumerable<IHitElementWithResistance> GetResistancesZvx(string concreteName, EInsulatingWidth insulatingWidth, double height, double length, double m, double q, bool checkFallbackResistance)
        {
            // ZVX checks the same moment m in both directions and the same shear q in both
            // directions.
            if (checkFallbackResistance)
            {
                return GetFallbackMinMax(concreteName, "ZVX", insulatingWidth.ToString(), height, length, m, m, q, q, 0.001);
            }

            return GetResistanceMinMax(concreteName, "ZVX", insulatingWidth.ToString(), height, length, m, m, q, q, 0.001);
        }

        /// <summary>
        /// Gets a collection of matching ZDX HIT elements of a specific concrete and insulationsthickness.
        /// This query looks for the smallest element to fill the resistance exactly.
        /// </summary>
        /// <param name="concreteName">Name of the concrete.</param>
        /// <param name="insulatingWidth">Width of the insulation.</param>
        /// <param name="height">Concrete height.</param>
        /// <param name="length">Line length.</param>
        /// <param name="v_min">Minimum utilization for vertical loads.</param>
        /// <param name="v_max">Maximum utilization for vertical loads.</param>
        /// <param name="checkFallbackResistance">Ob Fallback-Widerstände gesucht werden sollen.</param>
        public IEnumerable<IHitElementWithResistance> GetResistancesZdx(string concreteName, EInsulatingWidth insulatingWidth, double height, double length, double v_min, double v_max, bool checkFallbackResistance)
        {
            // ZDX checks no moment, so both moments are 0. Shear gets the lower bound v_min and
            // the upper bound v_max.
            if (checkFallbackResistance)
            {
                return GetFallbackMinMax(concreteName, "ZDX", insulatingWidth.ToString(), height, length, 0, 0, v_min, v_max, 0.001);
            }

            return GetResistanceMinMax(concreteName, "ZDX", insulatingWidth.ToString(), height, length, 0, 0, v_min, v_max, 0.001);
        }

        /// <summary>
        /// Gets a collection of matching DDL HIT elements of a specific concrete and insulationsthickness.
        /// This query looks for the smallest element to fill the resistance exactly.
        /// </summary>
        /// <param name="concreteName">Name of the concrete.</param>
        /// <param name="insulatingWidth">Width of the insulation.</param>
        /// <param name="height">Concrete height.</param>
        /// <param name="length">Line length.</param>
        /// <param name="m1">Resistance moment.</param>
        /// <param name="m2">Resistance moment.</param>
        /// <param name="v1">Resistance shear force.</param>
        /// <param name="v2">Resistance shear force.</param>
        /// <param name="checkFallbackResistance">Ob Fallback-Widerstände gesucht werden sollen.</param>
        public IEnumerable<IHitElementWithResistance> GetResistancesDdl(string concreteName, EInsulatingWidth insulatingWidth, double height, double length, double m1, double m2, double v1, double v2, bool checkFallbackResistance)
        {
            if (checkFallbackResistance)
            {
                return GetFallbackMinMax(concreteName, "DDL", insulatingWidth.ToString(), height, length, m1, m2, v1, v2, 0.001);
            }

            return GetResistanceMinMax(concreteName, "DDL", insulatingWidth.ToString(), height, length, m1, m2, v1, v2, 0.001);
        }

        /// <summary>
        /// Gets a collection of matching DVL HIT elements of a specific concrete and insulationsthickness.
        /// This query looks for the smallest element to fill the resistance exactly.
        /// </summary>
        /// <param name="concreteName">Name of the concrete.</param>
        /// <param name="insulatingWidth">Width of the insulation.</param>
        /// <param name="height">Concrete height.</param>
        /// <param name="length">Line length.</param>
        /// <param name="m1">Resistance moment.</param>
        /// <param name="m2">Resistance moment.</param>
        /// <param name="v1">Resistance shear force.</param>
        /// <param name="v2">Resistance shear force.</param>
        /// <param name="checkFallbackResistance">Ob Fallback-Widerstände gesucht werden sollen.</param>
        public IEnumerable<IHitElementWithResistance> GetResistancesDvl(string concreteName, EInsulatingWidth insulatingWidth, double height, double length, double m1, double m2, double v1, double v2, bool checkFallbackResistance)
        {
            if (checkFallbackResistance)
            {
                return GetFallbackMinMax(concreteName, "DVL", insulatingWidth.ToString(), height, length, m1, m2, v1, v2, 0.001);
            }

            return GetResistanceMinMax(concreteName, "DVL", insulatingWidth.ToString(), height, length, m1, m2, v1, v2, 0.001);
        }

        /// <summary>
        /// Same concrete fallback loop, run against the fallback table. Every result is flagged
        /// IsFallbackResistance. The result is null when no concrete is found, and is a deferred
        /// query otherwise.
        /// </summary>
        private IQueryable<IHitElementWithResistance> GetFallbackMinMax(string concreteName, string mainType, string insulatingWidthName, double height, double length,
                                                                        double m1, double m2, double v1, double v2, double delta = 0.001)
        {
            IQueryable<IHitElementWithResistance> query = null;

            foreach (var concrete in QueryConcretes(concreteName))
            {
                var parameter = new ElementQueryParameter
                {
                    MainType = mainType,
                    InsulatingWidthName = insulatingWidthName,
                    Concrete = concrete.Name,
                    Height = height,
                    Length = length
                };

                var resistance = new ResistanceQueryParameter
                {
                    M1 = m1,
                    M2 = m2,
                    V1 = v1,
                    V2 = v2,
                    MaximumUtilization = m_maximumUtilization,
                    Delta = delta
                };

                query = queryProvider
                        .MinMaxFallbackQuery(this, parameter, resistance)
                        .Select(r => ElementFactory.CreateFromResistance(r));

                if (query.Any()) break;
            }

            return query;
        }

        /// <summary>
        /// ToList finishes the concrete query before the per-concrete queries run on this same
        /// connection.
        /// </summary>
        private List<Concrete> QueryConcretes(string concreteName)
        {
            return queryProvider.ConcreteQuery(this, concreteName).ToList();
        }
    }
}
