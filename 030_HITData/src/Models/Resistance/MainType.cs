/*
 * Maps TAB_ELEMENT_MAINTYPE, the main types that Properties rows reference through their MainType
 * column. The Find methods in TableExtensions match on Name.
 */
namespace HIT.Data.Models.Resistance
{
    using System.Collections.Generic;
    using System.Diagnostics;
    using LinqToDB.Mapping;

    [Table(Name = "TAB_ELEMENT_MAINTYPE")]
    [DebuggerDisplay("{Name}")]
    public class MainType
    {
        [PrimaryKey, Nullable]
        public int? Id { get; set; }

        [Column(Name = "MainType", Length = 50), Nullable]
        public string Name { get; set; }

        [Association(ThisKey = "Id", OtherKey = "MainType", CanBeNull = true)]
        public IEnumerable<Properties> Properties { get; set; }
    }
}
