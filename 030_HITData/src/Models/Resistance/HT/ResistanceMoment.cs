using System.Collections.Generic;
using LinqToDB;
using LinqToDB.Common;
using LinqToDB.Mapping;

using FentaVan.Sql;

namespace HIT.Data.Models.Resistance.HT
{
    /// <summary>
    /// сущность служьбы HT 'Резервирование - момент'
    /// </summary>
    /// <remarks>
    /// таблица 'TAB_HT_RESISTANCE_MOMENT'
    /// </remarks>
    [Table("TAB_HT_RESISTANCE_MOMENT")]
    [RelativeScriptPath(@"Resistance\HT")]
    // ReSharper disable once InconsistentNaming
    public sealed class ResistanceMoment
    {
        /// <summary>
        /// идентификатор
        /// </summary>
        [PrimaryKey, Identity]
        public int Id { get; set; }

        /// <summary>
        /// ссылка на высоту бетонного покрытия
        /// </summary>
        [Column, NotNull]
        public int HeightId { get; set; }

        /// <summary>
        /// несущая способность при изгибе
        /// </summary>
        [Column, NotNull]
        public double Moment { get; set; }

        /// <summary>
        /// ссылка на несущую способность (резервирование)
        /// </summary>
        [Association(ThisKey = "Id", OtherKey = "ResistanceMomentId", CanBeNull = true)]
        public IEnumerable<ResistanceMomentAssoziation> MomentAssoziations { get; set; }

        /// <summary>
        /// ссылка на высоту бетонного покрытия
        /// </summary>
        [Association(ThisKey = "HeightId", OtherKey = "Id", CanBeNull = false)]
        public ConcreteCoverHeight Height { get; set; }
    }
}
