using System.Collections.Generic;
using LinqToDB.Mapping;

// ReSharper disable once CheckNamespace
namespace HIT.Data.Models.Resistance.HT
{
    /// <summary>
    /// сущность службы HT 'Резервирование - горизонтальные элементы/Resistance-Horizontal'
    /// </summary>
    /// <remarks>
    /// таблица 'TAB_HT_RESISTANCE_HORIZONTAL'
    /// </remarks>
    [Table("TAB_HT_RESISTANCE_HORIZONTAL")]
    [FentaVan.Sql.RelativeScriptPath(@"Resistance\HT")]
    public sealed class ResistanceHorizontal
    {
        /// <summary>
        /// идентификатор
        /// </summary>
        [PrimaryKey, Identity]
        public int Id { get; set; }
        /// <summary>
        /// Stored and not null. Every Resistance row references exactly one horizontal row through
        /// HorizontalId.
        /// </summary>
        [Column, NotNull]
        public double Parallel { get; set; }
        /// <summary>
        /// Stored and not null. Several Resistance rows may share this row through the Resistances
        /// back reference.
        /// </summary>
        [Column, NotNull]
        public double Perpendicular { get; set; }

        /// <summary>
        /// ссылка на несущую способность (резервирование)
        /// </summary>
        [Association(ThisKey = "Id", OtherKey = "HorizontalId", CanBeNull = true)]
        public IEnumerable<Resistance> Resistances { get; set; }
    }
}
