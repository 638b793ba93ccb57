/*
 * Maps one row of TAB_ELEMENT_BAR_DIAMETER. Each row is a bar-diameter variant of the Properties
 * row named by its ElementID. It owns the ElementHeight rows whose ElementID points back at its
 * Id.
 */
namespace HIT.Data.Models.Resistance
{
    using System.Collections.Generic;
    using FentaVan.Sql;
    using LinqToDB.Mapping;

    [Table(Name = "TAB_ELEMENT_BAR_DIAMETER")]
    public class BarDiameter
    {
        [PrimaryKey, Identity]
        public int Id { get; set; }

        /// <summary>
        /// ElementID and QsD share one Unique name, so a Properties row can list each QsD value
        /// only once.
        /// </summary>
        [Column, NotNull, Unique("TAB_ELEMENT_BAR_DIAMETER_UNIQUE")]
        public int ElementID { get; set; }

        [Column, NotNull, Unique("TAB_ELEMENT_BAR_DIAMETER_UNIQUE")]
        public int QsD { get; set; }

        [Column, NotNull]
        public int ZsD { get; set; }

        [Column]
        public bool ExcludedHalve { get; set; }

        [Column]
        public bool QuartersExcluded { get; set; }

        [Association(ThisKey = "Id", OtherKey = "ElementID", CanBeNull = true)]
        public IEnumerable<ElementHeight> Heights { get; set; }

        [Association(ThisKey = "ElementID", OtherKey = "ID", CanBeNull = false)]
        public Properties Properties { get; set; }
    }
}
