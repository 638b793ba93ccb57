/*
 * Maps TAB_ELEMENT_RESISTANCE_FALLBACK. It has the same shape and association chain as
 * TAB_ELEMENT_RESISTANCE: optional M1, M2, V1 and V2 per element height and concrete.
 * TableExtensions therefore filters and sorts both with identical expressions.
 */
namespace HIT.Data.Models.Resistance
{
    using FentaVan.Sql;
    using LinqToDB.Mapping;

    [Table(Name = "TAB_ELEMENT_RESISTANCE_FALLBACK")]
    public class FallbackResistance
    {
        [PrimaryKey, Identity]
        public int Id { get; set; }

        /// <summary>
        /// ElementId refers to ElementHeight.ID. Together with ConcreteId it allows one row per
        /// height and concrete.
        /// </summary>
        [Column, NotNull, Unique("TAB_ELEMENT_RESISTANCE_FALLBACK_UNIQUE")]
        public int ElementId { get; set; }

        [Column, NotNull, Unique("TAB_ELEMENT_RESISTANCE_FALLBACK_UNIQUE")]
        public int ConcreteId { get; set; }

        [Column, Nullable]
        public double? M1 { get; set; }

        [Column, Nullable]
        public double? M2 { get; set; }

        [Column, Nullable]
        public double? V1 { get; set; }

        [Column, Nullable]
        public double? V2 { get; set; }


        [Association(ThisKey = "ConcreteId", OtherKey = "ID", CanBeNull = false)]
        public Concrete Concrete { get; set; }

        [Association(ThisKey = "ElementId", OtherKey = "ID", CanBeNull = false)]
        public ElementHeight Height { get; set; }
    }
}
