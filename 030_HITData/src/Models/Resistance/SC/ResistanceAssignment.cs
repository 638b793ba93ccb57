/*
 * Maps TAB_SC_RESISTANCEASSIGNMENTS, which ties one SC Properties row, a height and a concrete
 * name to three ResistanceSection rows: SectionA, SectionB1 and SectionB4.
 */
namespace HIT.Data.Models.Resistance.SC
{
    using LinqToDB;
    using LinqToDB.Data;
    using LinqToDB.Mapping;

    [Table(Name = "TAB_SC_RESISTANCEASSIGNMENTS")]
    public sealed class ResistanceAssignment
    {
        /// <summary>
        /// The database fills Id, but Id is not part of the key; the primary key on the next three
        /// columns identifies a row.
        /// </summary>
        [Identity]
        public int Id { get; set; }

        /// <summary>
        /// The numbers in PrimaryKey set the order of the composite key: PropertiesId, then Height,
        /// then Concrete. Concrete holds a grade name, not a Concrete.ID.
        /// </summary>
        [Column, PrimaryKey(1)]
        public int PropertiesId { get; set; }

        [Column, PrimaryKey(2)]
        public double Height { get; set; }

        [Column, PrimaryKey(3)]
        public string Concrete { get; set; }

        [Column, NotNull]
        public int SectionAId { get; set; }

        [Column, NotNull]
        public int SectionB1Id { get; set; }

        [Column, NotNull]
        public int SectionB4Id { get; set; }


        [Association(ThisKey = "PropertiesId", OtherKey = "Id", CanBeNull = false)]
        public Properties Properties { get; set; }


        [Association(ThisKey = "SectionAId", OtherKey = "Id", CanBeNull = false)]
        public ResistanceSection SectionA { get; set; }

        [Association(ThisKey = "SectionB1Id", OtherKey = "Id", CanBeNull = false)]
        public ResistanceSection SectionB1 { get; set; }

        [Association(ThisKey = "SectionB4Id", OtherKey = "Id", CanBeNull = false)]
        public ResistanceSection SectionB4 { get; set; }
    }
}
