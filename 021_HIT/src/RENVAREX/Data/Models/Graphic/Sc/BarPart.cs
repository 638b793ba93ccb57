/*
 * Maps BarParts rows, keyed by bar id plus position, onto an abstract base whose concrete subtype
 * LinqToDB chooses per row.
 */
using System;

using FentaVan.Sql;

using LinqToDB.Mapping;

using Unique = FentaVan.Sql.UniqueAttribute;

namespace RENVAREX.Data.Models.Graphic.Sc
{
    [InheritanceMapping(Type = typeof(BarPartLength), IsDefault = true)]
    [InheritanceMapping(Code = 0, Type = typeof(BarPartArc))]
    [Table(Name = "BarParts")]
    public abstract class BarPart
    {
        [PrimaryKey(1)]
        [Column]
        public int BarId { get; set; }

        [PrimaryKey(2)]
        [Column]
        public int Position { get; set; }

        /// <summary>
        /// Length also serves as the discriminator: a row with Length 0 loads as BarPartArc, and
        /// any other value loads as BarPartLength.
        /// </summary>
        [Column(IsDiscriminator = true)]
        public double Length { get; set; }

        [Association(ThisKey = "BarId",
                     OtherKey = "Id",
                     CanBeNull = false)]
        public Bar Bar { get; set; }
    }
}
