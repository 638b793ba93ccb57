using System;
using System.Collections.Generic;
using LinqToDB;
using LinqToDB.Mapping;

using FentaVan.Sql;

namespace HIT.Data.Models.Resistance.HT
{
    // ReSharper disable once InconsistentNaming

    /// <summary>
    /// сущность службы HT 'Настройки/Properties'
    /// </summary>
    /// <remarks>
    /// таблица 'TAB_HT_PROPERTIES'
    /// </remarks>
    [Table("TAB_HT_PROPERTIES")]
    [RelativeScriptPath(@"Resistance\HT")]
    public sealed class Properties
    {
        /// <summary>
        /// идентификатор
        /// </summary>
        [PrimaryKey, Identity]
        public int Id { get; set; }
        /// <summary>
        /// Acts as the key of the many-to-one join to InsulatingWidth.Name. The column is limited
        /// to 50 characters and cannot be null, so a row whose name has no matching InsulatingWidth
        /// cannot resolve its required association.
        /// </summary>
        [Column(Length = 50), NotNull]
        //Quasi PK in InsulationWidth
        public string InsulatingWidthName { get; set; }

        /// <summary>
        /// Stored and not null. The predicate Width(int) filters on InsulatingWidth.Width, not on
        /// this column.
        /// </summary>
        [Column, NotNull]
        public double Width { get; set; }
        /// <summary>
        /// тип конструкции
        /// </summary>
        [Column, NotNull]
        public int Type { get; set; }

        /// <summary>
        /// количество продольной арматуры на растяжение
        /// </summary>
        [Column, NotNull]
        public int TensionBars { get; set; }

        /// <summary>
        /// количество поперечной арматуры
        /// </summary>
        [Column, NotNull]
        public int ShearBars { get; set; }

        /// <summary>
        /// диаметр продольной арматуры на растяжение
        /// </summary>
        [Column(CanBeNull = true), Nullable]
        public int? TensionBarDiameter { get; set; }

        /// <summary>
        /// диаметр поперечной арматуры
        /// </summary>
        [Column(CanBeNull = true), Nullable]
        public int? ShearBarDiameter { get; set; }

        /// <summary>
        /// ссылка на изоляционный слой
        /// </summary>
        [Association(ThisKey = "InsulatingWidthName", OtherKey = "Name", CanBeNull = false)]
        public InsulatingWidth InsulatingWidth { get; set; } 

        /// <summary>
        /// ссылка на несущую способность (резервирование)
        /// </summary>
        [Association(ThisKey = "Id", OtherKey = "PropertiesId", CanBeNull = true)]
        public IEnumerable<Resistance> Resistances { get; set; }
    }
}
