/*
 * Maps TAB_ELEMENT_RESISTANCE, optional M1, M2, V1 and V2 values for one element height and one
 * concrete grade.
 */
namespace HIT.Data.Models.Resistance
{
    using FentaVan.Sql;
    using LinqToDB.Mapping;

    [Table(Name = "TAB_ELEMENT_RESISTANCE")]
    public class Resistance
    {
        [PrimaryKey, Identity]
        public int ID { get; set; }

        /// <summary>
        /// ElementID refers to ElementHeight.ID. Each height and concrete pair may appear only
        /// once, because ElementID and ConcreteID share one Unique name.
        /// </summary>
        [Column, NotNull, Unique("TAB_ELEMENT_RESISTANCE_UNIQUE")]
        public int ElementID { get; set; }

        [Column, NotNull, Unique("TAB_ELEMENT_RESISTANCE_UNIQUE")]
        public int ConcreteID { get; set; }

        /// <summary>
        /// Each of the four values can be null on its own.
        /// </summary>
        [Column, Nullable]
        public double? M1 { get; set; }

        [Column, Nullable]
        public double? M2 { get; set; }

        [Column, Nullable]
        public double? V1 { get; set; }

        [Column, Nullable]
        public double? V2 { get; set; }

        [Association(ThisKey = "ConcreteID", OtherKey = "ID", CanBeNull = false)]
        public Concrete Concrete { get; set; }

        [Association(ThisKey = "ElementID", OtherKey = "ID", CanBeNull = false)]
        public ElementHeight Height { get; set; }
    }
}
