/*
 * Maps TAB_ELEMENT_PROPERTIES, one element configuration with its main type, insulating width,
 * three bar counts and length. It heads the chain Properties, BarDiameter, ElementHeight,
 * Resistance. Find and OrderDefault reach it from a resistance row through
 * Height.Diameter.Properties.
 */
namespace HIT.Data.Models.Resistance
{
    using System.Collections.Generic;
    using FentaVan.Sql;
    using LinqToDB.Mapping;

    [Table(Name = "TAB_ELEMENT_PROPERTIES")]
    public class Properties
    {
        [PrimaryKey, Identity]
        public int ID { get; set; }

        [Column(Length = 50), Nullable]
        public string Prefix { get; set; }

        [Column(Length = 50), NotNull]
        public string InsulatingWidthName { get; set; }

        /// <summary>
        /// The property is named MainTypeId while the column is MainType. The MainType association
        /// uses the property name as its ThisKey.
        /// </summary>
        [Column(Name = "MainType"), NotNull]
        public int MainTypeId { get; set; }

        [Column, NotNull]
        public int TB { get; set; }

        [Column, NotNull]
        public int SB { get; set; }

        [Column, NotNull]
        public int CSB { get; set; }

        [Column, NotNull]
        public double Length { get; set; }

        [Association(ThisKey = "ID", OtherKey = "ElementID", CanBeNull = true)]
        public IEnumerable<BarDiameter> Diameters { get; set; }

        [Association(ThisKey = "MainTypeId", OtherKey = "Id", CanBeNull = false)]
        public MainType MainType { get; set; }

        [Association(ThisKey = "InsulatingWidthName", OtherKey = "Name", CanBeNull = false)]
        public InsulatingWidth InsulatingWidth { get; set; }
    }
}
