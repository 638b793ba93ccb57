using System.Collections.Generic;
using System.Linq;
using HIT.Contract;
using HIT.Data.Query;

namespace HIT.Data
{
    /// <summary>
    /// The DD search and the min/max search over the resistance table that the ZVX, ZDX, DDL and DVL searches use.
    /// </summary>
    public sealed partial class HitSearchConnection
    {
        /// <summary>
        /// Gets a collection of matching DD HIT elements of a specific concrete and insulating width.
        /// </summary>
        public IEnumerable<IHitElementWithResistance> GetResistancesDd(string concreteName, EInsulatingWidth insulatingWidth, double height, double length, double m1, double m2,
                                                                       double v1, double v2)
        {
            return GetResistanceMinMax(concreteName, "DD", insulatingWidth.ToString(), height, length, m1, m2, v1, v2, 0.001);
        }

        /// <summary>
        /// The concrete fallback loop of <see cref="GetFallbackMinMax"/>, run with the min/max query on the resistance table.
        /// The result is null when no concrete is found, and is a deferred query otherwise.
        /// </summary>
        private IQueryable<IHitElementWithResistance> GetResistanceMinMax(string concreteName, string mainType, string insulatingWidthName, double height, double length,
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
                        .MinMaxQuery(this, parameter, resistance)
                        .Select(r => ElementFactory.CreateFromResistance(r, null));

                if (query.Any()) break;
            }

            return query;
        }
    }
}
