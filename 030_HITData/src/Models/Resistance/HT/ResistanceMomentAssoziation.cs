using LinqToDB.Mapping;

// ReSharper disable once CheckNamespace
namespace HIT.Data.Models.Resistance.HT
{
    /// <summary>
    /// сущность служьбы HT 'Резервирование - Момент'
    /// </summary>
    /// <remarks>
    /// таблица 'TAB_HT_RESISTANCE_MOMENT_ASSOZIATIONS'
    /// </remarks>
    [Table("TAB_HT_RESISTANCE_MOMENT_ASSOZIATIONS")]
    [FentaVan.Sql.RelativeScriptPath(@"Resistance\HT")]
    // ReSharper disable once InconsistentNaming
    public sealed class ResistanceMomentAssoziation
    {
        /// <summary>
        /// идентификатор
        /// </summary>
        [PrimaryKey, Identity]
        public int Id { get; set; }

        /// <summary>
        /// ссылка на несущую способность (резервирование)
        /// </summary>
        [Column, NotNull]
        public int ResistanceId { get; set; }

        /// <summary>
        /// ссылка на момент
        /// </summary>
        [Column, NotNull]
        public int ResistanceMomentId { get; set; }
        /// <summary>
        /// Required link to the owning Resistance. This row is one entry of that Resistance's
        /// MomentGroup, so one Resistance can reach many ResistanceMoment rows through this table.
        /// </summary>
        [Association(ThisKey = "ResistanceId", OtherKey = "Id", CanBeNull = false)]
        public Resistance Resistance { get; set; }

        /// <summary>
        /// Required link to the moment value. One ResistanceMoment can be shared by several
        /// Resistance rows, each through its own association row.
        /// </summary>
        [Association(ThisKey = "ResistanceMomentId", OtherKey = "Id", CanBeNull = false)]
        public ResistanceMoment Moment { get; set; }
    }
}
