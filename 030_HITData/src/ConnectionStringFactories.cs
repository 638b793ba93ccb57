using JetOleDb;
using HIT.Data;

namespace HIT.Data
{
    /// <summary>
    /// Shared factory instance; it keeps no state, so one instance serves every caller.
    /// </summary>
    public static class ConnectionStringFactories
    {
        public static AccessConnectionStringFactory Access { get;} = new AccessConnectionStringFactory();
    }

    /// <summary>
    /// Factory for connection strings for access databases.
    /// </summary>
    public sealed class AccessConnectionStringFactory
    {
        /// <summary>
        /// Get a new connection string for the path of the access database file.
        /// </summary>
        /// <param name="dataSource">Path to the access database</param>
        public string GetConnectionString(string dataSource)
        {
            // The Jet 4.0 OLE DB provider opens Access database files and is available only to
            // 32-bit processes.
            var builder = new OleDbConnectionStringBuilder
            {
                DataSource = dataSource,
                Provider = "Microsoft.Jet.OLEDB.4.0"
            };
            builder.Add("Jet OLEDB:Database Password", "<database-password>");
            return builder.ConnectionString;
        }
    }
}
