/*
 * Declares query factories, each a delegate that takes a LinqToDB data context and parameters and
 * returns an IQueryable that callers can compose further before it runs.
 */
using System;
using System.Linq;
using HIT.Data.Models.Resistance;
using LinqToDB;


namespace HIT.Data.Query
{
    public interface IResistanceQueryProvider
    {
        Func<IDataContext, ElementQueryParameter, ResistanceQueryParameter, IQueryable<Models.Resistance.Resistance>> BasicQuery { get; }

        Func<IDataContext, ElementQueryParameter, ResistanceQueryParameter, IQueryable<Models.Resistance.Resistance>> MvxQuery { get; }

        Func<IDataContext, ElementQueryParameter, ResistanceQueryParameter, IQueryable<Models.Resistance.Resistance>> GreaterQuery { get; }

        Func<IDataContext, ElementQueryParameter, ResistanceQueryParameter, IQueryable<Models.Resistance.Resistance>> MinMaxQuery { get; }
        
        /// <summary>
        /// Takes the same inputs as MinMaxQuery but yields FallbackResistance rows instead of
        /// Resistance.
        /// </summary>
        Func<IDataContext, ElementQueryParameter, ResistanceQueryParameter, IQueryable<FallbackResistance>> MinMaxFallbackQuery { get; }
        
        /// <summary>
        /// Filters Concrete rows by a string rather than by the parameter objects.
        /// </summary>
        Func<IDataContext, string, IQueryable<Concrete>> ConcreteQuery { get; }

    }
}
