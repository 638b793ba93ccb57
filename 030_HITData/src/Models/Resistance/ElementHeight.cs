/*
 * Maps TAB_ELEMENT_HEIGHT, the heights offered for one bar-diameter row. Here ElementID points to
 * BarDiameter.Id, not to a Properties row, while both resistance tables point at this row's ID.
 */
namespace HIT.Data.Models.Resistance
{
    using System.Collections.Generic;
    using FentaVan.Sql;
    using LinqToDB.Mapping;

    [Table(Name = "TAB_ELEMENT_HEIGHT")]
    public class ElementHeight
    {
        [PrimaryKey, Identity]
        public int ID { get; set; }

        [Column, NotNull, Unique("TAB_ELEMENT_HEIGHT_UNIQUE")]
        public int ElementID { get; set; }

        /// <summary>
        /// A bar-diameter row can list each height once, since ElementID and Height share one
        /// Unique name.
        /// </summary>
        [Column, NotNull, Unique("TAB_ELEMENT_HEIGHT_UNIQUE")]
        public double Height { get; set; }

        [Association(ThisKey = "ElementID", OtherKey = "Id", CanBeNull = false)]
        public BarDiameter Diameter { get; set; }

        [Association(ThisKey = "ID", OtherKey = "ElementId", CanBeNull = true)]
        public IEnumerable<FallbackResistance> FallbackResistances { get; set; }

        [Association(ThisKey = "ID", OtherKey = "ElementID", CanBeNull = true)]
        public IEnumerable<Resistance> Resistances { get; set; }
    }
}
