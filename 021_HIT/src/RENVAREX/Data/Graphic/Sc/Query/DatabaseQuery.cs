/*
 * Looks up bar data for a structural element in a SQLite database, using LinqToDB queries on one
 * injected data context. Each name method filters the ElementAssignment table by one bar kind and
 * the element's name, and returns the assigned bar name. GetBarByName then fetches that bar
 * together with its parts. Factory opens the database file under the program's database directory
 * and wraps the new context in a query object.
 */
using System;
using System.IO;
using System.Linq;
using HIT.Contract;
using RENVAREX.Data.Models.Graphic.Sc;
using LinqToDB;
using LinqToDB.Common;
using LinqToDB.Data;
using LinqToDB.DataProvider;
using LinqToDB.DataProvider.SQLite;

namespace RENVAREX.Data.Graphic.Sc.Query
{
    internal sealed class DatabaseQuery : IElementAssignmentQuery,
                                          IBarQuery
    {
        public DatabaseQuery(IDataContext context)
        {
            Context = context;
        }

        public IDataContext Context { get; }

        /// <summary>
        /// The four name lookups differ only in the ElementAssignmentType they filter on.
        /// SingleOrDefault returns null when no row matches and throws when two or more do.
        /// </summary>
        public String GetShearbarName(String scElementName)
        {
            return (from a in Context.GetTable<ElementAssignment>()
                    where (a.ElementType == ElementAssignmentType.Shearbar) && (a.ScElementName == scElementName)
                    select a.ElementName).SingleOrDefault();
        }

        public String GetStirrupbarName(String scElementName)
        {
            return (from a in Context.GetTable<ElementAssignment>()
                    where (a.ElementType == ElementAssignmentType.Stirrupbar) && (a.ScElementName == scElementName)
                    select a.ElementName).SingleOrDefault();
        }

        public String GetTensionbarName(String scElementName)
        {
            return (from a in Context.GetTable<ElementAssignment>()
                    where (a.ElementType == ElementAssignmentType.Tensionbar) && (a.ScElementName == scElementName)
                    select a.ElementName).SingleOrDefault();
        }

        public String GetPressurebarName(String scElementName)
        {
            return (from a in Context.GetTable<ElementAssignment>()
                    where (a.ElementType == ElementAssignmentType.Pressurebar) && (a.ScElementName == scElementName)
                    select a.ElementName).SingleOrDefault();
        }

        public RENVAREX.Data.Models.Graphic.Sc.Bar GetBarByName(String barName)
        {
            // LoadWith fills the Parts association in the same query, so callers get the bar's
            // parts without a second lookup; an unknown name yields null.
            return (from b in Context.GetTable<RENVAREX.Data.Models.Graphic.Sc.Bar>().LoadWith(b => b.Parts)
                    where (b.Name == barName)
                    select b).SingleOrDefault();
        }

        #region Factory class

        public static class Factory
        {
            public static DataContext CreateContext()
            {
                String dbPath = Path.Combine(ProgramProperties.DatabaseDirectory, "Data", "RENVAREX-SC.Graphic.mdb");
                // The file is a SQLite database under the .mdb name (data/ScGraphic.sql).
                String connectionString = "Data Source=" + dbPath;
                // SQLiteProvider.System selects the System.Data.SQLite ADO.NET provider for
                // LinqToDB.
                IDataProvider dataProvider = SQLiteTools.GetDataProvider(SQLiteProvider.System);
                return new DataContext(dataProvider, connectionString);
            }

            public static DatabaseQuery Create()
            {
                // Each call builds a fresh DataContext, so separate query objects never share a
                // context.
                IDataContext context = CreateContext();
                return new DatabaseQuery(context);
            }
        }

        #endregion //Factory class
    }
}
