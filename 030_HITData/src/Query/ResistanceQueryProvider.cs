/*
 * Supplies the LinqToDB queries that look up Resistance rows for one element and one set of loads,
 * plus a Concrete lookup by name. Each query is a delegate that takes an IDataContext and
 * parameter values and returns an IQueryable that has not yet run. Every Resistance query starts
 * from the same five-way match on main type name, insulating width name, concrete name, height and
 * length. Some then add a load filter, and all apply the same ten-key ordering. The Uncompiled and
 * Compiled nested classes hold the same queries, as plain lambdas in one and as
 * CompiledQuery.Compile results in the other. The static constructor wraps each set in one
 * provider instance, exposed through UncompiledProvider and CompiledProvider.
 */
using System;
using System.Linq;
using FentaVan.Extensions;
using HIT.Data.Models.Resistance;
using LinqToDB;
using static HIT.Contract.EInsulatingWidth;

namespace HIT.Data.Query
{
    /// <summary>
    /// Holds six query delegates behind IResistanceQueryProvider, so a caller can switch between
    /// compiled and uncompiled execution by choosing an instance without changing how it calls the
    /// queries. Instances are immutable: every delegate is set once in the constructor and exposed
    /// only through a get-only property.
    /// </summary>
    public class ResistanceQueryProvider : IResistanceQueryProvider
    {
        /// <summary>
        /// Private, so the two static instances built in the static constructor are the only ones
        /// this class creates. Arguments must come in the order basic, Mvx, greater, min-max,
        /// min-max fallback, concrete. The first four share one delegate type, so swapping two of
        /// them still compiles and silently routes calls to the wrong query.
        /// </summary>
        private ResistanceQueryProvider(
            Func<IDataContext, ElementQueryParameter, ResistanceQueryParameter, IQueryable<Models.Resistance.Resistance>> basicQuery,
            Func<IDataContext, ElementQueryParameter, ResistanceQueryParameter, IQueryable<Models.Resistance.Resistance>> mvxQuery,
            Func<IDataContext, ElementQueryParameter, ResistanceQueryParameter, IQueryable<Models.Resistance.Resistance>> greaterQuery,
            Func<IDataContext, ElementQueryParameter, ResistanceQueryParameter, IQueryable<Models.Resistance.Resistance>> minMaxQuery,
            Func<IDataContext, ElementQueryParameter, ResistanceQueryParameter, IQueryable<FallbackResistance>> minMaxFallbackQuery,
            Func<IDataContext, string, IQueryable<Concrete>> concreteQuery)
        {
            // Every argument passes through ThrowIfNull before it is stored. Nothing else in the
            // class checks these delegates again, so the query properties are used as stored here.
            BasicQuery = basicQuery.ThrowIfNull(nameof(basicQuery));
            MvxQuery = mvxQuery.ThrowIfNull(nameof(mvxQuery));
            GreaterQuery = greaterQuery.ThrowIfNull(nameof(greaterQuery));
            MinMaxQuery = minMaxQuery.ThrowIfNull(nameof(minMaxQuery));
            MinMaxFallbackQuery = minMaxFallbackQuery.ThrowIfNull(nameof(minMaxFallbackQuery));
            ConcreteQuery = concreteQuery.ThrowIfNull(nameof(concreteQuery));
        }

        /// <summary>
        /// Runs once, before the first use of any static member of ResistanceQueryProvider. Reading
        /// Uncompiled and Compiled members here initializes both nested classes. As a result, the
        /// CompiledQuery.Compile calls in Compiled run even when a caller only ever asks for
        /// UncompiledProvider. If either nested initializer throws, this type initializer fails,
        /// and later access to the class throws TypeInitializationException.
        /// </summary>
        static ResistanceQueryProvider()
        {
            // Wraps the plain lambdas. Each call builds a fresh expression tree, which LinqToDB
            // translates when the returned query is enumerated.
            UncompiledProvider = new ResistanceQueryProvider(
                Uncompiled.BasicQuery,
                Uncompiled.MvxQuery,
                Uncompiled.GreaterQuery,
                Uncompiled.MinMaxQuery,
                Uncompiled.MinMaxFallbackQuery,
                Uncompiled.ConcreteQuery);

            // Wraps the CompiledQuery.Compile delegates. Calls reuse the compiled form instead of
            // handing LinqToDB a newly built expression tree each time, and only the data context
            // and the two parameter values change between calls.
            CompiledProvider = new ResistanceQueryProvider(
                Compiled.BasicQuery,
                Compiled.MvxQuery,
                Compiled.GreaterQuery,
                Compiled.MinMaxQuery,
                Compiled.MinMaxFallbackQuery,
                Compiled.ConcreteQuery);
        }

        /// <summary>
        ///     Gets the uncompiled query provider instance.
        /// </summary>
        public static IResistanceQueryProvider UncompiledProvider { get; }

        /// <summary>
        ///     Gets the compiled query provider instance.
        /// </summary>
        public static IResistanceQueryProvider CompiledProvider { get; }


        /// <summary>
        /// Matches only on the element fields and adds no load filter. Unlike the other Resistance
        /// queries, it requests no LoadWith, so associations serve only filtering and ordering
        /// inside the generated SQL.
        /// </summary>
        public Func<IDataContext, ElementQueryParameter, ResistanceQueryParameter, IQueryable<Models.Resistance.Resistance>> BasicQuery { get; }

        /// <summary>
        /// Keeps rows whose larger absolute moment and larger absolute shear each give a
        /// load-to-resistance ratio no higher than MaximumUtilization; Uncompiled.MvxQuery traces
        /// an example.
        /// </summary>
        public Func<IDataContext, ElementQueryParameter, ResistanceQueryParameter, IQueryable<Models.Resistance.Resistance>> MvxQuery { get; }

        /// <summary>
        /// Keeps rows whose signed M1, M2, V1 and V2 each exceed the matching load divided by
        /// MaximumUtilization, or lie within Delta of that quotient.
        /// </summary>
        public Func<IDataContext, ElementQueryParameter, ResistanceQueryParameter, IQueryable<Models.Resistance.Resistance>> GreaterQuery { get; }

        /// <summary>
        /// Applies the same element match, eager loading, utilization filter and ordering as
        /// MvxQuery.
        /// </summary>
        public Func<IDataContext, ElementQueryParameter, ResistanceQueryParameter, IQueryable<Models.Resistance.Resistance>> MinMaxQuery { get; }

        /// <summary>
        /// Returns every element match with no load filter, projected into FallbackResistance, with
        /// M1 to V2 read through their Value members.
        /// </summary>
        public Func<IDataContext, ElementQueryParameter, ResistanceQueryParameter, IQueryable<FallbackResistance>> MinMaxFallbackQuery { get; }

        /// <summary>
        /// Returns every Concrete row whose Name equals the given string; the query puts no limit
        /// on the count, so zero or several rows are possible.
        /// </summary>
        public Func<IDataContext, string, IQueryable<Concrete>> ConcreteQuery { get; }

        /// <summary>
        ///     Provides a set of all queries for compiled query executions.
        /// </summary>
        public static class Compiled
        {
            /// <summary>
            /// Each query is compiled once from the same expression as its Uncompiled namesake.
            /// </summary>
            public static Func<IDataContext, ElementQueryParameter, ResistanceQueryParameter, IQueryable<Models.Resistance.Resistance>> BasicQuery { get; } =
                CompiledQuery.Compile<IDataContext, ElementQueryParameter, ResistanceQueryParameter, IQueryable<Models.Resistance.Resistance>>(
                (db, elementParameter, resistanceParameter) => db.GetTable<Models.Resistance.Resistance>()
                                                                 .Where(resistance => resistance.Height.Diameter.Properties.MainType.Name == elementParameter.MainType &&
                                                                                      resistance.Height.Diameter.Properties.InsulatingWidthName == elementParameter.InsulatingWidthName &&
                                                                                      resistance.Concrete.Name == elementParameter.Concrete &&
                                                                                      resistance.Height.Height == elementParameter.Height &&
                                                                                      resistance.Height.Diameter.Properties.Length == elementParameter.Length)
                                                                 .OrderBy(resistance => resistance.Concrete.Name)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.MainType.Name)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.CSB + resistance.Height.Diameter.Properties.TB + resistance.Height.Diameter.Properties.SB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.CSB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.TB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.SB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.QsD + resistance.Height.Diameter.ZsD)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.QsD)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.ZsD)
                                                                 .ThenBy(resistance => resistance.Height.Height));

            /// <summary>
            /// Compiled form of Uncompiled.MvxQuery. The six LoadWith calls make LinqToDB fill
            /// Concrete, Height, Diameter, Properties, InsulatingWidth and MainType on each
            /// returned row, so callers can walk those navigations on the materialized objects. The
            /// resistance parameter is an argument of the compiled delegate. Its M1, M2, V1, V2 and
            /// MaximumUtilization are therefore bound per call rather than fixed into the compiled
            /// query, so one delegate serves every load case.
            /// </summary>
            public static Func<IDataContext, ElementQueryParameter, ResistanceQueryParameter, IQueryable<Models.Resistance.Resistance>> MvxQuery { get; } =
                CompiledQuery.Compile<IDataContext, ElementQueryParameter, ResistanceQueryParameter, IQueryable<Models.Resistance.Resistance>>(
                (db, elementParameter, resistanceParameter) => db.GetTable<Models.Resistance.Resistance>()
                                                                 .LoadWith(r => r.Concrete)
                                                                 .LoadWith(r => r.Height)
                                                                 .LoadWith(r => r.Height.Diameter)
                                                                 .LoadWith(r => r.Height.Diameter.Properties)
                                                                 .LoadWith(r => r.Height.Diameter.Properties.InsulatingWidth)
                                                                 .LoadWith(r => r.Height.Diameter.Properties.MainType)
                                                                 .Where(resistance => resistance.Height.Diameter.Properties.MainType.Name == elementParameter.MainType &&
                                                                                      resistance.Height.Diameter.Properties.InsulatingWidthName == elementParameter.InsulatingWidthName &&
                                                                                      resistance.Concrete.Name == elementParameter.Concrete &&
                                                                                      resistance.Height.Height == elementParameter.Height &&
                                                                                      resistance.Height.Diameter.Properties.Length == elementParameter.Length)
                                                                 .Where(resistance => Math.Max(Math.Abs(resistanceParameter.M1), Math.Abs(resistanceParameter.M2)) / Math.Max(Math.Abs(resistance.M1.Value), Math.Abs(resistance.M2.Value)) <= resistanceParameter.MaximumUtilization &&
                                                                                      Math.Max(Math.Abs(resistanceParameter.V1), Math.Abs(resistanceParameter.V2)) / Math.Max(Math.Abs(resistance.V1.Value), Math.Abs(resistance.V2.Value)) <= resistanceParameter.MaximumUtilization)
                                                                 .OrderBy(resistance => resistance.Concrete.Name)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.MainType.Name)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.CSB + resistance.Height.Diameter.Properties.TB + resistance.Height.Diameter.Properties.SB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.CSB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.TB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.SB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.QsD + resistance.Height.Diameter.ZsD)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.QsD)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.ZsD)
                                                                 .ThenBy(resistance => resistance.Height.Height));

            /// <summary>
            /// Compiled form of Uncompiled.GreaterQuery, with the same eager loading as MvxQuery.
            /// Four separate conditions joined by &amp;&amp; must all hold, one each for M1, M2, V1
            /// and V2. A row that is large enough in three components but short in the fourth is
            /// dropped. Each component is divided by MaximumUtilization before the comparison, and
            /// Delta gives the tolerance on the equal side.
            /// </summary>
            public static Func<IDataContext, ElementQueryParameter, ResistanceQueryParameter, IQueryable<Models.Resistance.Resistance>> GreaterQuery { get; } =
                CompiledQuery.Compile<IDataContext, ElementQueryParameter, ResistanceQueryParameter, IQueryable<Models.Resistance.Resistance>>(
                (db, elementParameter, resistanceParameter) => db.GetTable<Models.Resistance.Resistance>()
                                                                 .LoadWith(r => r.Concrete)
                                                                 .LoadWith(r => r.Height)
                                                                 .LoadWith(r => r.Height.Diameter)
                                                                 .LoadWith(r => r.Height.Diameter.Properties)
                                                                 .LoadWith(r => r.Height.Diameter.Properties.InsulatingWidth)
                                                                 .LoadWith(r => r.Height.Diameter.Properties.MainType)
                                                                 .Where(resistance => resistance.Height.Diameter.Properties.MainType.Name == elementParameter.MainType &&
                                                                                      resistance.Height.Diameter.Properties.InsulatingWidthName == elementParameter.InsulatingWidthName &&
                                                                                      resistance.Concrete.Name == elementParameter.Concrete &&
                                                                                      resistance.Height.Height == elementParameter.Height &&
                                                                                      resistance.Height.Diameter.Properties.Length == elementParameter.Length)
                                                                 .Where(resistance => (resistance.M1.Value > resistanceParameter.M1 / resistanceParameter.MaximumUtilization || Math.Abs(resistance.M1.Value - resistanceParameter.M1 / resistanceParameter.MaximumUtilization) <= resistanceParameter.Delta) &&
                                                                                      (resistance.M2.Value > resistanceParameter.M2 / resistanceParameter.MaximumUtilization || Math.Abs(resistance.M2.Value - resistanceParameter.M2 / resistanceParameter.MaximumUtilization) <= resistanceParameter.Delta) &&
                                                                                      (resistance.V1.Value > resistanceParameter.V1 / resistanceParameter.MaximumUtilization || Math.Abs(resistance.V1.Value - resistanceParameter.V1 / resistanceParameter.MaximumUtilization) <= resistanceParameter.Delta) &&
                                                                                      (resistance.V2.Value > resistanceParameter.V2 / resistanceParameter.MaximumUtilization || Math.Abs(resistance.V2.Value - resistanceParameter.V2 / resistanceParameter.MaximumUtilization) <= resistanceParameter.Delta))
                                                                 .OrderBy(resistance => resistance.Concrete.Name)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.MainType.Name)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.CSB + resistance.Height.Diameter.Properties.TB + resistance.Height.Diameter.Properties.SB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.CSB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.TB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.SB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.QsD + resistance.Height.Diameter.ZsD)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.QsD)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.ZsD)
                                                                 .ThenBy(resistance => resistance.Height.Height));

            /// <summary>
            /// Compiled form of Uncompiled.MinMaxQuery. Its eager loading, filters and ordering
            /// match the compiled MvxQuery term for term, so both return the same rows for the same
            /// arguments. The two are written out separately, so an edit to one does not reach the
            /// other.
            /// </summary>
            public static Func<IDataContext, ElementQueryParameter, ResistanceQueryParameter, IQueryable<Models.Resistance.Resistance>> MinMaxQuery { get; } =
                CompiledQuery.Compile<IDataContext, ElementQueryParameter, ResistanceQueryParameter, IQueryable<Models.Resistance.Resistance>>(
                (db, elementParameter, resistanceParameter) => db.GetTable<Models.Resistance.Resistance>()
                                                                 .LoadWith(r => r.Concrete)
                                                                 .LoadWith(r => r.Height)
                                                                 .LoadWith(r => r.Height.Diameter)
                                                                 .LoadWith(r => r.Height.Diameter.Properties)
                                                                 .LoadWith(r => r.Height.Diameter.Properties.InsulatingWidth)
                                                                 .LoadWith(r => r.Height.Diameter.Properties.MainType)
                                                                 .Where(resistance => resistance.Height.Diameter.Properties.MainType.Name == elementParameter.MainType &&
                                                                                      resistance.Height.Diameter.Properties.InsulatingWidthName == elementParameter.InsulatingWidthName &&
                                                                                      resistance.Concrete.Name == elementParameter.Concrete &&
                                                                                      resistance.Height.Height == elementParameter.Height &&
                                                                                      resistance.Height.Diameter.Properties.Length == elementParameter.Length)
                                                                 .Where(resistance => Math.Max(Math.Abs(resistanceParameter.M1), Math.Abs(resistanceParameter.M2)) / Math.Max(Math.Abs(resistance.M1.Value), Math.Abs(resistance.M2.Value)) <= resistanceParameter.MaximumUtilization &&
                                                                                      Math.Max(Math.Abs(resistanceParameter.V1), Math.Abs(resistanceParameter.V2)) / Math.Max(Math.Abs(resistance.V1.Value), Math.Abs(resistance.V2.Value)) <= resistanceParameter.MaximumUtilization)
                                                                 .OrderBy(resistance => resistance.Concrete.Name)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.MainType.Name)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.CSB + resistance.Height.Diameter.Properties.TB + resistance.Height.Diameter.Properties.SB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.CSB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.TB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.SB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.QsD + resistance.Height.Diameter.ZsD)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.QsD)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.ZsD)
                                                                 .ThenBy(resistance => resistance.Height.Height));

            /// <summary>
            /// Compiled form of Uncompiled.MinMaxFallbackQuery. The Select comes after the full
            /// ordering, so the FallbackResistance rows keep the Resistance order even though none
            /// of the sort keys is copied into the result. No utilization or Delta condition
            /// appears, so every row that passes the element match is returned.
            /// </summary>
            public static Func<IDataContext, ElementQueryParameter, ResistanceQueryParameter, IQueryable<FallbackResistance>> MinMaxFallbackQuery { get; } =
                CompiledQuery.Compile<IDataContext, ElementQueryParameter, ResistanceQueryParameter, IQueryable<FallbackResistance>>(
                (db, elementParameter, resistanceParameter) => db.GetTable<Models.Resistance.Resistance>()
                                                                 .LoadWith(r => r.Concrete)
                                                                 .LoadWith(r => r.Height)
                                                                 .LoadWith(r => r.Height.Diameter)
                                                                 .LoadWith(r => r.Height.Diameter.Properties)
                                                                 .LoadWith(r => r.Height.Diameter.Properties.InsulatingWidth)
                                                                 .LoadWith(r => r.Height.Diameter.Properties.MainType)
                                                                 .Where(resistance => resistance.Height.Diameter.Properties.MainType.Name == elementParameter.MainType &&
                                                                                      resistance.Height.Diameter.Properties.InsulatingWidthName == elementParameter.InsulatingWidthName &&
                                                                                      resistance.Concrete.Name == elementParameter.Concrete &&
                                                                                      resistance.Height.Height == elementParameter.Height &&
                                                                                      resistance.Height.Diameter.Properties.Length == elementParameter.Length)
                                                                 .OrderBy(resistance => resistance.Concrete.Name)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.MainType.Name)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.CSB + resistance.Height.Diameter.Properties.TB + resistance.Height.Diameter.Properties.SB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.CSB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.TB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.SB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.QsD + resistance.Height.Diameter.ZsD)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.QsD)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.ZsD)
                                                                 .ThenBy(resistance => resistance.Height.Height)
                                                                 .Select(resistance => new FallbackResistance
                                                                 {
                                                                     Concrete = resistance.Concrete,
                                                                     Height = resistance.Height,
                                                                     M1 = resistance.M1.Value,
                                                                     M2 = resistance.M2.Value,
                                                                     V1 = resistance.V1.Value,
                                                                     V2 = resistance.V2.Value
                                                                 }));

            /// <summary>
            /// Compiled form of Uncompiled.ConcreteQuery. The name is a compiled-query argument, so
            /// one delegate serves every concrete name.
            /// </summary>
            public static Func<IDataContext, string, IQueryable<Concrete>> ConcreteQuery { get; } =
                CompiledQuery.Compile<IDataContext, string, IQueryable<Concrete>>(
                (db, name) => db.GetTable<Concrete>()
                                .Where(concrete => concrete.Name == name));
        }

        /// <summary>
        ///     Provides a set of all queries for uncompiled query executions.
        /// </summary>
        public static class Uncompiled
        {
            /// <summary>
            /// Matches a Resistance row only when all five element fields agree: main type name,
            /// insulating width name and concrete name, plus height and length, each by equality.
            /// The ordering sorts by concrete name and then main type name. Next comes the sum CSB
            /// + TB + SB, then CSB, TB and SB alone, then QsD + ZsD before QsD and ZsD alone, then
            /// height. For example, properties (CSB 1, TB 1, SB 1) sum to 3 and come before (2, 1,
            /// 1), which sum to 4. Between (2, 1, 1) and (1, 2, 1), which both sum to 4, the CSB
            /// key of 1 puts the second first.
            /// </summary>
            public static Func<IDataContext, ElementQueryParameter, ResistanceQueryParameter, IQueryable<Models.Resistance.Resistance>> BasicQuery { get; } =
                (db, elementParameter, resistanceParameter) => db.GetTable<Models.Resistance.Resistance>()
                                                                 .Where(resistance => resistance.Height.Diameter.Properties.MainType.Name == elementParameter.MainType &&
                                                                                      resistance.Height.Diameter.Properties.InsulatingWidthName == elementParameter.InsulatingWidthName &&
                                                                                      resistance.Concrete.Name == elementParameter.Concrete &&
                                                                                      resistance.Height.Height == elementParameter.Height &&
                                                                                      resistance.Height.Diameter.Properties.Length == elementParameter.Length)
                                                                 .OrderBy(resistance => resistance.Concrete.Name)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.MainType.Name)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.CSB + resistance.Height.Diameter.Properties.TB + resistance.Height.Diameter.Properties.SB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.CSB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.TB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.SB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.QsD + resistance.Height.Diameter.ZsD)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.QsD)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.ZsD)
                                                                 .ThenBy(resistance => resistance.Height.Height);

            /// <summary>
            /// After the element match, a row is kept only if two ratios stay within
            /// MaximumUtilization. One is the larger absolute requested moment over the larger
            /// absolute moment resistance; the other is the same for shear. Example: requested M1
            /// −30 and M2 20 give 30, and a row with M1 50 and M2 −40 gives 50. The ratio 0.6
            /// passes when MaximumUtilization is 0.6 or more. Signs are dropped on both sides, so
            /// the direction of the row's resistance need not match the direction of the load.
            /// </summary>
            public static Func<IDataContext, ElementQueryParameter, ResistanceQueryParameter, IQueryable<Models.Resistance.Resistance>> MvxQuery { get; } =
                (db, elementParameter, resistanceParameter) => db.GetTable<Models.Resistance.Resistance>()
                                                                 .LoadWith(r => r.Concrete)
                                                                 .LoadWith(r => r.Height)
                                                                 .LoadWith(r => r.Height.Diameter)
                                                                 .LoadWith(r => r.Height.Diameter.Properties)
                                                                 .LoadWith(r => r.Height.Diameter.Properties.InsulatingWidth)
                                                                 .LoadWith(r => r.Height.Diameter.Properties.MainType)
                                                                 .Where(resistance => resistance.Height.Diameter.Properties.MainType.Name == elementParameter.MainType &&
                                                                                      resistance.Height.Diameter.Properties.InsulatingWidthName == elementParameter.InsulatingWidthName &&
                                                                                      resistance.Concrete.Name == elementParameter.Concrete &&
                                                                                      resistance.Height.Height == elementParameter.Height &&
                                                                                      resistance.Height.Diameter.Properties.Length == elementParameter.Length)
                                                                 .Where(resistance => Math.Max(Math.Abs(resistanceParameter.M1), Math.Abs(resistanceParameter.M2)) / Math.Max(Math.Abs(resistance.M1.Value), Math.Abs(resistance.M2.Value)) <= resistanceParameter.MaximumUtilization &&
                                                                                      Math.Max(Math.Abs(resistanceParameter.V1), Math.Abs(resistanceParameter.V2)) / Math.Max(Math.Abs(resistance.V1.Value), Math.Abs(resistance.V2.Value)) <= resistanceParameter.MaximumUtilization)
                                                                 .OrderBy(resistance => resistance.Concrete.Name)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.MainType.Name)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.CSB + resistance.Height.Diameter.Properties.TB + resistance.Height.Diameter.Properties.SB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.CSB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.TB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.SB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.QsD + resistance.Height.Diameter.ZsD)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.QsD)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.ZsD)
                                                                 .ThenBy(resistance => resistance.Height.Height);

            /// <summary>
            /// Has the same eager loading, element match, utilization check and ordering as
            /// MvxQuery. Only the larger value of each pair enters the check, so components are not
            /// paired. Requested M1 10 and M2 40 against a row with M1 50 and M2 5 give 40 / 50 =
            /// 0.8, and the row passes at a MaximumUtilization of 0.8 even though its M2 is below
            /// the requested M2.
            /// </summary>
            public static Func<IDataContext, ElementQueryParameter, ResistanceQueryParameter, IQueryable<Models.Resistance.Resistance>> MinMaxQuery { get; } =
                (db, elementParameter, resistanceParameter) => db.GetTable<Models.Resistance.Resistance>()
                                                                 .LoadWith(r => r.Concrete)
                                                                 .LoadWith(r => r.Height)
                                                                 .LoadWith(r => r.Height.Diameter)
                                                                 .LoadWith(r => r.Height.Diameter.Properties)
                                                                 .LoadWith(r => r.Height.Diameter.Properties.InsulatingWidth)
                                                                 .LoadWith(r => r.Height.Diameter.Properties.MainType)
                                                                 .Where(resistance => resistance.Height.Diameter.Properties.MainType.Name == elementParameter.MainType &&
                                                                                      resistance.Height.Diameter.Properties.InsulatingWidthName == elementParameter.InsulatingWidthName &&
                                                                                      resistance.Concrete.Name == elementParameter.Concrete &&
                                                                                      resistance.Height.Height == elementParameter.Height &&
                                                                                      resistance.Height.Diameter.Properties.Length == elementParameter.Length)
                                                                 .Where(resistance => Math.Max(Math.Abs(resistanceParameter.M1), Math.Abs(resistanceParameter.M2)) / Math.Max(Math.Abs(resistance.M1.Value), Math.Abs(resistance.M2.Value)) <= resistanceParameter.MaximumUtilization &&
                                                                                      Math.Max(Math.Abs(resistanceParameter.V1), Math.Abs(resistanceParameter.V2)) / Math.Max(Math.Abs(resistance.V1.Value), Math.Abs(resistance.V2.Value)) <= resistanceParameter.MaximumUtilization)
                                                                 .OrderBy(resistance => resistance.Concrete.Name)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.MainType.Name)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.CSB + resistance.Height.Diameter.Properties.TB + resistance.Height.Diameter.Properties.SB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.CSB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.TB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.SB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.QsD + resistance.Height.Diameter.ZsD)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.QsD)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.ZsD)
                                                                 .ThenBy(resistance => resistance.Height.Height);

            /// <summary>
            /// Unlike MvxQuery, each component is compared on its own and keeps its sign. Example:
            /// load M1 40 with MaximumUtilization 0.8 sets the threshold to 50. A row M1 of 60
            /// passes by being greater, and 49.99 passes with Delta 0.05 because the gap of 0.01 is
            /// within it. A row M1 of 45 fails. A negative load gives a negative threshold: M2 −20
            /// at 0.8 gives −25, which a row M2 of 10 exceeds.
            /// </summary>
            public static Func<IDataContext, ElementQueryParameter, ResistanceQueryParameter, IQueryable<Models.Resistance.Resistance>> GreaterQuery { get; } =
                (db, elementParameter, resistanceParameter) => db.GetTable<Models.Resistance.Resistance>()
                                                                 .LoadWith(r => r.Concrete)
                                                                 .LoadWith(r => r.Height)
                                                                 .LoadWith(r => r.Height.Diameter)
                                                                 .LoadWith(r => r.Height.Diameter.Properties)
                                                                 .LoadWith(r => r.Height.Diameter.Properties.InsulatingWidth)
                                                                 .LoadWith(r => r.Height.Diameter.Properties.MainType)
                                                                 .Where(resistance => resistance.Height.Diameter.Properties.MainType.Name == elementParameter.MainType &&
                                                                                      resistance.Height.Diameter.Properties.InsulatingWidthName == elementParameter.InsulatingWidthName &&
                                                                                      resistance.Concrete.Name == elementParameter.Concrete &&
                                                                                      resistance.Height.Height == elementParameter.Height &&
                                                                                      resistance.Height.Diameter.Properties.Length == elementParameter.Length)
                                                                 .Where(resistance => (resistance.M1.Value > resistanceParameter.M1 / resistanceParameter.MaximumUtilization || Math.Abs(resistance.M1.Value - resistanceParameter.M1 / resistanceParameter.MaximumUtilization) <= resistanceParameter.Delta) &&
                                                                                      (resistance.M2.Value > resistanceParameter.M2 / resistanceParameter.MaximumUtilization || Math.Abs(resistance.M2.Value - resistanceParameter.M2 / resistanceParameter.MaximumUtilization) <= resistanceParameter.Delta) &&
                                                                                      (resistance.V1.Value > resistanceParameter.V1 / resistanceParameter.MaximumUtilization || Math.Abs(resistance.V1.Value - resistanceParameter.V1 / resistanceParameter.MaximumUtilization) <= resistanceParameter.Delta) &&
                                                                                      (resistance.V2.Value > resistanceParameter.V2 / resistanceParameter.MaximumUtilization || Math.Abs(resistance.V2.Value - resistanceParameter.V2 / resistanceParameter.MaximumUtilization) <= resistanceParameter.Delta))
                                                                 .OrderBy(resistance => resistance.Concrete.Name)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.MainType.Name)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.CSB + resistance.Height.Diameter.Properties.TB + resistance.Height.Diameter.Properties.SB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.CSB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.TB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.SB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.QsD + resistance.Height.Diameter.ZsD)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.QsD)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.ZsD)
                                                                 .ThenBy(resistance => resistance.Height.Height);

            /// <summary>
            /// Applies the eager loading, element match and ordering, with no load filter. It then
            /// projects each row into a FallbackResistance that carries the Concrete and Height
            /// navigations and the four resistance values read through Value. The Select is the
            /// last step, so the sort runs on Resistance columns and the projected rows keep that
            /// order.
            /// </summary>
            public static Func<IDataContext, ElementQueryParameter, ResistanceQueryParameter, IQueryable<FallbackResistance>> MinMaxFallbackQuery { get; } =
                (db, elementParameter, resistanceParameter) => db.GetTable<Models.Resistance.Resistance>()
                                                                 .LoadWith(r => r.Concrete)
                                                                 .LoadWith(r => r.Height)
                                                                 .LoadWith(r => r.Height.Diameter)
                                                                 .LoadWith(r => r.Height.Diameter.Properties)
                                                                 .LoadWith(r => r.Height.Diameter.Properties.InsulatingWidth)
                                                                 .LoadWith(r => r.Height.Diameter.Properties.MainType)
                                                                 .Where(resistance => resistance.Height.Diameter.Properties.MainType.Name == elementParameter.MainType &&
                                                                                      resistance.Height.Diameter.Properties.InsulatingWidthName == elementParameter.InsulatingWidthName &&
                                                                                      resistance.Concrete.Name == elementParameter.Concrete &&
                                                                                      resistance.Height.Height == elementParameter.Height &&
                                                                                      resistance.Height.Diameter.Properties.Length == elementParameter.Length)
                                                                 .OrderBy(resistance => resistance.Concrete.Name)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.MainType.Name)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.CSB + resistance.Height.Diameter.Properties.TB + resistance.Height.Diameter.Properties.SB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.CSB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.TB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.Properties.SB)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.QsD + resistance.Height.Diameter.ZsD)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.QsD)
                                                                 .ThenBy(resistance => resistance.Height.Diameter.ZsD)
                                                                 .ThenBy(resistance => resistance.Height.Height)
                                                                 .Select(resistance => new FallbackResistance
                                                                 {
                                                                     Concrete = resistance.Concrete,
                                                                     Height = resistance.Height,
                                                                     M1 = resistance.M1.Value,
                                                                     M2 = resistance.M2.Value,
                                                                     V1 = resistance.V1.Value,
                                                                     V2 = resistance.V2.Value
                                                                 });

            /// <summary>
            /// Plain equality on Name with no ordering, so when several rows match, they come back
            /// in whatever order the database returns.
            /// </summary>
            public static Func<IDataContext, string, IQueryable<Concrete>> ConcreteQuery { get; } =
                (db, name) => db.GetTable<Concrete>()
                                .Where(concrete => concrete.Name == name);
        }
    }
}
