/*
 * Extension helpers that open or close a connection only when its state calls for it, copy a data
 * reader into a DataTable, and list the user tables through the connection's schema.
 */
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Linq;

namespace FentaVan.Extensions
{
    /// <summary>Helpers on ADO.NET connections and readers.</summary>
    public static class DataExtensions
    {
        public static void OpenIfNot(this DbConnection connection)
        {
            if (connection.State != ConnectionState.Open) connection.Open();
        }

        public static void CloseIfOpen(this DbConnection connection)
        {
            // Any state other than Closed, such as Broken, is closed too.
            if (connection.State != ConnectionState.Closed) connection.Close();
        }

        public static void OpenIfNot(this IDbConnection connection)
        {
            if (connection.State != ConnectionState.Open) connection.Open();
        }

        public static void CloseIfOpen(this IDbConnection connection)
        {
            if (connection.State != ConnectionState.Closed) connection.Close();
        }

        /// <summary>Reads the rest of the reader into a table and closes it.</summary>
        public static DataTable ToDataTable(this IDataReader reader)
        {
            var table = new DataTable();
            // The using disposes the reader even when Load throws, so the reader passed in cannot
            // be used again afterwards.
            using (reader) table.Load(reader);
            return table;
        }

        /// <summary>The names of the user tables of the database.</summary>
        public static List<string> GetTableNames(this DbConnection connection)
        {
            // Opens the connection if needed and leaves it open; the fourth restriction value, the
            // table type, limits the schema rows to those of type TABLE.
            connection.OpenIfNot();
            return connection.GetSchema("Tables", new string[] { null, null, null, "TABLE" }).Rows
                             .Cast<DataRow>().Select(row => (string)row["TABLE_NAME"]).ToList();
        }
    }
}
