/*
 * Holds an arc segment of a bar: start, end, radius and the Mx/My columns, which ComponentFactory
 * copies unchanged into ReinforcementBarPartArc.
 */
using FentaVan.Sql;

using LinqToDB.Mapping;

using Unique = FentaVan.Sql.UniqueAttribute;

namespace RENVAREX.Data.Models.Graphic.Sc
{
    public sealed class BarPartArc : BarPart
    {
        [Column]
        public double ArcEnd { get; set; }

        [Column]
        public double ArcStart { get; set; }

        [Column]
        public double Mx { get; set; }

        [Column]
        public double My { get; set; }

        [Column]
        public double Radius { get; set; }
    }
}
