using LinqToDB.Mapping;

using HIT.Contract;

namespace HIT.Data.Models.Resistance.SC
{
    /// <summary>
    /// ваблона ResistanceSection
    /// </summary>
    [Table("TAB_SC_RESISTANCES")]
    public sealed class ResistanceSection : IHitScResistanceSection
    {
        /// <inheritdoc />
        [PrimaryKey, Identity]
        public int Id { get; set; }

        /// <inheritdoc />
        [Column, NotNull]
        public double Vrd { get; set; }

        /// <inheritdoc />
        [Column, NotNull]
        public double Mrd_Minus { get; set; }

        /// <inheritdoc />
        [Column, NotNull]
        public double Mrd_Plus { get; set; }
    }
}
