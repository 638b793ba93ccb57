/*
 * Maps TAB_SC_PROPERTIES, a separate property table. It holds its main type as text and its
 * insulating width as an EInsulatingWidth value, rather than referencing MainType and
 * InsulatingWidth rows. Its resistance assignments link back through PropertiesId.
 */
namespace HIT.Data.Models.Resistance.SC
{
    using System.Collections.Generic;
    using HIT.Contract;
    using LinqToDB.Data;
    using LinqToDB.Mapping;

    [Table(Name = "TAB_SC_PROPERTIES")]
    public sealed class Properties
    {
        [PrimaryKey, Identity]
        public int Id { get; set; }

        [Column, NotNull]
        public string MainType { get; set; }

        [Column, NotNull]
        public EInsulatingWidth InsulatingWidth { get; set; }

        [Column, NotNull]
        public int Tensionbars { get; set; }

        [Column, NotNull]
        public double TensionbarDiameter { get; set; }

        [Column, NotNull]
        public double MountingThread { get; set; }

        [Column, NotNull]
        public int Shearbars { get; set; }

        [Column, NotNull]
        public double ShearbarDiameter { get; set; }


        /// <summary>
        /// One row can own many assignments, one for each height and concrete name pair.
        /// </summary>
        [Association(ThisKey = "Id", OtherKey = "PropertiesId", CanBeNull = true)]
        public IEnumerable<ResistanceAssignment> Resistances { get; set; }
    }
}
