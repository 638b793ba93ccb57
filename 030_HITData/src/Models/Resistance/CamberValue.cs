/*
 * Maps TAB_CAMBER_VALUES, two optional values for each combination of height, insulating width
 * name and concrete id. Every lookup column is nullable and no association is declared, so queries
 * must match these columns themselves.
 */
namespace HIT.Data.Models.Resistance
{
    using LinqToDB.Mapping;

    /// <summary>
    /// <see cref="System.Data.DataTable"/> TAB_CAMBER_VALUES
    /// </summary>
    [Table(Name = "TAB_CAMBER_VALUES")]
    public class CamberValue
    {
        [PrimaryKey, Identity]
        public int ID { get; set; }

        [Column, Nullable]
        public int? Height { get; set; }

        [Column(Length = 50), Nullable]
        public string InsulatingWidthName { get; set; }

        [Column, Nullable]
        public int? ConcreteID { get; set; }

        [Column, Nullable]
        public double? Value1 { get; set; }

        [Column, Nullable]
        public double? Value2 { get; set; }
    }
}
