/*
 * Maps ElementAssignments rows, linking an Sc element name and an element kind to an ElementName.
 * The name and the kind together form one unique key.
 */
using FentaVan.Sql;

using LinqToDB.Mapping;


namespace RENVAREX.Data.Models.Graphic.Sc
{
    [Table(Name = "ElementAssignments")]
    public sealed class ElementAssignment
    {
        [PrimaryKey]
        [Identity]
        [Column]
        public int Id { get; set; }

        [Unique("UK_ElementAssignments_Name_Type")]
        [Column]
        public string ScElementName { get; set; }

        [Unique("UK_ElementAssignments_Name_Type")]
        [Column]
        public ElementAssignmentType ElementType { get; set; }

        [Column]
        public string ElementName { get; set; }
    }
}
