using System;
using System.Linq;
using RENVAREX.Data.Models.Resistance.SC;
using LinqToDB;

namespace RENVAREX.Data.Query.Sc
{
    /// <summary>
    /// Builds an unexecuted query that runs only when enumerated against the supplied context.
    /// </summary>
    public interface IAssignmentQueryProvider
    {
        Func<IDataContext, ElementQueryParameter, ResistanceQueryParameter, IQueryable<ResistanceAssignment>> QuerySectionA { get; }
    }
}
