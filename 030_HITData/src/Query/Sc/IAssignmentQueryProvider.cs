/*
 * Declares one delegate that builds a composable query of resistance assignments from a data
 * context and parameters.
 */
using System;
using System.Linq;
using HIT.Data.Models.Resistance.SC;
using LinqToDB;

namespace HIT.Data.Query.Sc
{
    public interface IAssignmentQueryProvider
    {
        Func<IDataContext, ElementQueryParameter, ResistanceQueryParameter, IQueryable<ResistanceAssignment>> QuerySectionA { get; }
    }
}
