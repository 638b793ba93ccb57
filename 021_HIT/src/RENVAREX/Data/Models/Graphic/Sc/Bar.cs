/*
 * Maps a Bars row: an identity key, name, diameter and a non-null article number of up to 15
 * characters. Its parts are linked through their BarId and may be absent.
 */
using System.Collections.Generic;

using FentaVan.Sql;

using LinqToDB.Mapping;

using Unique = FentaVan.Sql.UniqueAttribute;
using RENVAREX.Data.Graphic.Sc;

namespace RENVAREX.Data.Models.Graphic.Sc
{
    [Table(Name = "Bars")]
    public class Bar
    {
        [PrimaryKey]
        [Identity]
        [Column]
        public int Id { get; set; }

        [Column]
        public string Name { get; set; }

        [Column]
        public double Diameter { get; set; }

        [Column(Length = 15)]
        [NotNull]
        public string ArticleNumber { get; set; }

        [Association(ThisKey = "Id",
                     OtherKey = "BarId",
                     CanBeNull = true)]
        public List<BarPart> Parts { get; set; }

    }
}
