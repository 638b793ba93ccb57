/*
 * Maps TAB_CONCRETECOVER_HEIGHT, pairs of element height and concrete cover that HT moment rows
 * reference through HeightId.
 */
namespace HIT.Data.Models.Resistance
{
    using System.Collections.Generic;
    using FentaVan.Sql;
    using HIT.Data.Models.Resistance.HT;
    using LinqToDB.Mapping;

    [Table(Name = "TAB_CONCRETECOVER_HEIGHT")]
    public sealed class ConcreteCoverHeight
    {
        [PrimaryKey, Identity]
        public int Id { get; set; }

        [Column, NotNull, Unique("TAB_CONCRETECOVER_HEIGHT_UNIQUE")]
        public double ElementHeight { get; set; }

        [Column, NotNull, Unique("TAB_CONCRETECOVER_HEIGHT_UNIQUE")]
        public double ConcreteCover { get; set; }

        /// <summary>
        /// Computed from the two stored columns and never written to the table. For example,
        /// ElementHeight 200 and ConcreteCover 30 give 170.
        /// </summary>
        [NotColumn]
        public double HeightWithoutCover { get { return ElementHeight - ConcreteCover; } }

        [Association(ThisKey = "Id", OtherKey = "HeightId", CanBeNull = true)]
        public IEnumerable<HT.ResistanceMoment> HtMoments { get; set; }
    }
}
