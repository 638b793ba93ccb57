/*
 * Builds the LinqToDB query that selects ResistanceAssignment rows matching an element's height,
 * concrete and insulating width whose section A values cover the requested shear and moments. The
 * query is a plain lambda in Uncompiled, and the static constructor wraps it in the provider
 * exposed as UncompiledProvider. The two structs at the end carry the element and load values the
 * lambda reads.
 */
using System;
using System.Linq;
using FentaVan.Extensions;
using HIT.Data.Models.Resistance;
using HIT.Data.Models.Resistance.SC;
using LinqToDB;
using HIT.Contract;
using static HIT.Contract.EInsulatingWidth;

namespace HIT.Data.Query.Sc
{
    public sealed class AssignmentQueryProvider : IAssignmentQueryProvider
    {

        public AssignmentQueryProvider(Func<IDataContext, ElementQueryParameter, ResistanceQueryParameter, IQueryable<ResistanceAssignment>> querySectionA)
        {
            QuerySectionA = querySectionA.ThrowIfNull(nameof(querySectionA));
        }

        static AssignmentQueryProvider()
        {
            UncompiledProvider = new AssignmentQueryProvider(Uncompiled.QuerySectionA);
        }

        /// <summary>
        ///     Gets the uncompiled query provider instance.
        /// </summary>
        public static IAssignmentQueryProvider UncompiledProvider { get; }

        /// <summary>
        ///     Gets the compiled query provider instance.
        /// </summary>
        public static IAssignmentQueryProvider CompiledProvider { get; }

        public Func<IDataContext, ElementQueryParameter, ResistanceQueryParameter, IQueryable<ResistanceAssignment>> QuerySectionA { get; }

        /// <summary>
        ///     Provides a set of all queries for uncompiled query executions.
        /// </summary>
        public static class Uncompiled
        {
            /// <summary>
            /// Because &amp;&amp; binds tighter than ||, the first filter pairs each mounting
            /// thread with its own height offset. For an element height of 200, thread-16
            /// assignments must have height 133 and thread-22 ones height 128; any other thread
            /// never matches. Insulating width is compared as int on both sides. Section A must
            /// then give Vrd at least Ved, Mrd_Plus at least Med_Plus, and Mrd_Minus at most
            /// Med_Minus.
            /// </summary>
            public static Func<IDataContext, ElementQueryParameter, ResistanceQueryParameter, IQueryable<ResistanceAssignment>> QuerySectionA { get; } =
                (db, elementParameter, resistanceParameter) => db.GetTable<ResistanceAssignment>()
                                                                 .LoadWith(r => r.Properties)
                                                                 .LoadWith(r => r.SectionA)
                                                                 .LoadWith(r => r.SectionB1)
                                                                 .LoadWith(r => r.SectionB4)
                                                                 .Where(assignment => assignment.Properties.MountingThread == 16 && assignment.Height == elementParameter.Height - 67 ||
                                                                                      assignment.Properties.MountingThread == 22 && assignment.Height == elementParameter.Height - 72)
                                                                 .Where(assignment => assignment.Concrete == elementParameter.Concrete &&
                                                                                      (int) assignment.Properties.InsulatingWidth == (int) elementParameter.InsulatingWidth)
                                                                 .Where(assignment => assignment.SectionA.Vrd >= resistanceParameter.Ved &&
                                                                                      assignment.SectionA.Mrd_Minus <= resistanceParameter.Med_Minus &&
                                                                                      assignment.SectionA.Mrd_Plus >= resistanceParameter.Med_Plus);
        }

    }

    /// <summary>
    /// Element side of the assignment lookup: the query subtracts a thread-specific offset from
    /// Height and matches Concrete and InsulatingWidth directly.
    /// </summary>
    public struct ElementQueryParameter
    {
        public EInsulatingWidth InsulatingWidth { get; set; }

        public double Height { get; set; }

        public string Concrete { get; set; }
    }

    /// <summary>
    /// Load side: Ved is checked against section A Vrd, Med_Plus against Mrd_Plus, and Med_Minus
    /// against Mrd_Minus.
    /// </summary>
    public struct ResistanceQueryParameter
    {
        public double Ved { get; set; }

        public double Med_Plus { get; set; }

        public double Med_Minus { get; set; }
    }
}
