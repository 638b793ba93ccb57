/*
 * Maps TAB_INSULATING_WIDTH, keyed by its Name text. Plain and HT Properties rows store that text
 * in InsulatingWidthName, so renaming a row breaks those links unless the referencing rows change
 * as well.
 */
namespace HIT.Data.Models.Resistance
{
    using System.Collections.Generic;
    using FentaVan.Sql;
    using LinqToDB.Mapping;

    [Table(Name = "TAB_INSULATING_WIDTH")]
    public class InsulatingWidth
    {
        [Column(Length = 50), NotNull, PrimaryKey]
        public string Name { get; set; }

        [Column]
        public double Width { get; set; }

        [Association(ThisKey = "Name", OtherKey = "InsulatingWidthName", CanBeNull = true)]
        public IEnumerable<Properties> Properties { get; set; }

        [Association(ThisKey = "Name", OtherKey = "InsulatingWidthName", CanBeNull = true)]
        public IEnumerable<HT.Properties> HtProperties { get; set; }
    }
}
