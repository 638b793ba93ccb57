/*
 * Maps TAB_CONCRETES, one concrete grade with its elastic modulus. It links the grade to the
 * plain, fallback and HT resistance rows through their concrete id columns.
 */
namespace HIT.Data.Models.Resistance
{
    using System.Collections.Generic;
    using System.Diagnostics;
    using FentaVan.Sql;
    using HIT.Data.Models.Resistance.HT;
    using LinqToDB.Mapping;

    [Table(Name = "TAB_CONCRETES")]
    [DebuggerDisplay("{Name}")]
    public class Concrete
    {
        /// <summary>
        /// ID has no Identity attribute, so an insert must supply the value itself.
        /// </summary>
        [Column, PrimaryKey, NotNull]
        public int ID { get; set; }

        [Column(Name = "Concrete", Length = 50), NotNull, Unique("TAB_CONCRETES_UNIQUE")]
        public string Name { get; set; }

        /// <summary>
        /// Name and EModul together form one unique key. FindConcretesDesc ranks grades by EModul.
        /// </summary>
        [Column(Name = "eModul"), NotNull, Unique("TAB_CONCRETES_UNIQUE")]
        public double EModul { get; set; }

        [Association(ThisKey = "ID", OtherKey = "ConcreteId", CanBeNull = true)]
        public IEnumerable<FallbackResistance> FallbackResistances { get; set; }

        [Association(ThisKey = "ID", OtherKey = "ConcreteID", CanBeNull = true)]
        public IEnumerable<Resistance> Resistances { get; set; }

        [Association(ThisKey = "ID", OtherKey = "ConcreteId", CanBeNull = true)]
        public IEnumerable<HT.Resistance> HtResistances { get; set; }
    }
}
