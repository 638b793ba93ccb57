/*
 * Maps the TVName table, keyed by NAME. Each name comes with optional VARNAME and VARINDEX texts
 * of up to 50 characters.
 */
namespace HIT.Data.Models.Resistance
{
    using System.Diagnostics;
    using FentaVan.Sql;
    using LinqToDB.Mapping;

    [Table(Name = "TVName")]
    [DebuggerDisplay("{Name}")]
    public class TVName
    {
        [Column(Name = "NAME", Length = 50), PrimaryKey, NotNull]
        public string Name { get; set; }

        [Column(Name = "VARNAME", Length = 50), Nullable]
        public string Varname { get; set; }

        [Column(Name = "VARINDEX", Length = 50), Nullable]
        public string VarIndex { get; set; }
    }
}
