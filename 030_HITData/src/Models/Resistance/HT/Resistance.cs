using System.Collections.Generic;
using LinqToDB.Mapping;

// ReSharper disable once CheckNamespace
namespace HIT.Data.Models.Resistance.HT
{
    /// <summary>
    /// сущность службы HT 'Резервирование'
    /// </summary>
    /// <remarks>
    /// таблица 'TAB_HT_RESISTANCE'
    /// </remarks>
    [Table("TAB_HT_RESISTANCE")]
    [FentaVan.Sql.RelativeScriptPath(@"Resistance\HT")]
    public sealed class Resistance
    {
        /// <summary>
        /// идентификатор
        /// </summary>
        [PrimaryKey, Identity]
        public int Id { get; set; }
        /// <summary>
        /// Ссылка на тип конструкции
        /// </summary>
        [Column, NotNull, FentaVan.Sql.Unique("TAB_HT_RESISTANCE_UNIQUE")]
        // QUASI-PK TAB_HT_PROPERTIES
        public int PropertiesId { get; set; }

        /// <summary>
        /// Ссылка на бетон
        /// </summary>
        [Column, NotNull, FentaVan.Sql.Unique("TAB_HT_RESISTANCE_UNIQUE")]
        public int ConcreteId { get; set; }

        /// <summary>
        /// ссылка на горизонтальный элемент 
        /// </summary>
        [Column, NotNull]
        public int HorizontalId { get; set; }

        /// <summary>
        /// Тип конструкции
        /// </summary>
        [Association(ThisKey = "PropertiesId", OtherKey = "Id", CanBeNull = false)]
        public Properties Properties { get; set; }

        /// <summary>
        /// Тип бетона
        /// </summary>
        [Association(ThisKey = "ConcreteId", OtherKey = "ID", CanBeNull = false)]
        public Concrete Concrete { get; set; }

        /// <summary>
        /// резервирование в горизонтальной части на срез
        /// </summary>
        [Association(ThisKey = "HorizontalId", OtherKey = "Id", CanBeNull = false)]
        public ResistanceHorizontal Horizontal { get; set; }

        /// <summary>
        /// Несущая cпособность при изгибе
        /// </summary>
        [Association(ThisKey = "Id", OtherKey = "ResistanceId", CanBeNull = true)]
        public IEnumerable<ResistanceMomentAssoziation> MomentGroup { get; set; }
    }
}
