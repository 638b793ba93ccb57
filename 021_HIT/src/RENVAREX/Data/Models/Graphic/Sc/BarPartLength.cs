/*
 * Adds the Slope column to a straight bar part; ComponentFactory rotates the part's unit direction
 * by it.
 */
using FentaVan.Sql;

using LinqToDB.Mapping;

using Unique = FentaVan.Sql.UniqueAttribute;

namespace RENVAREX.Data.Models.Graphic.Sc
{
    /// <summary>
    /// Bewehrungsstab mit gerader Bewehrung
    /// </summary>
    public sealed class BarPartLength : BarPart
    {
        [Column]
        public double Slope { get; set; }
    }
}
