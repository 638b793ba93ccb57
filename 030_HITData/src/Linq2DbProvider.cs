using System;
using LinqToDB;
using LinqToDB.Data;
using LinqToDB.DataProvider;
using LinqToDB.DataProvider.SQLite;

namespace HIT.Data
{
    /// <summary>
    /// Linq2DB-Provider für die Linq-Abfragen.
    /// </summary>
    public class Linq2DbProvider : ILinq2DbProvider
    {
        /// <summary>
        /// The data provider is created on the first connection or context, then shared by all
        /// later ones from this instance.
        /// </summary>
        private readonly Lazy<IDataProvider> m_dataProvider;

        /// <summary>
        /// Protected, so instances come only from the static factory methods with a fixed provider.
        /// </summary>
        protected Linq2DbProvider(Func<IDataProvider> providerFactory)
        {
            m_dataProvider = new Lazy<IDataProvider>(providerFactory);
        }

        public string ConnectionString { get; set; }

        /// <summary>
        /// Liefert den Anbieter für die Verwendung der Access-Datenbank.
        /// </summary>
        public static Linq2DbProvider GetAccessProvider(string connectionString)
        {
            return new Linq2DbProvider(() => SQLiteTools.GetDataProvider(SQLiteProvider.System))
            {
                ConnectionString = connectionString
            };
        }

        /// <summary>
        /// Liefert den Anbieter für die Verwendung der SQLite-Datenbank.
        /// </summary>
        public static Linq2DbProvider GetSqliteProvider(string connectionString)
        {
            // "SQLite.Classic" selects the linq2db SQLite provider for the System.Data.SQLite
            // library.
            return new Linq2DbProvider(() => SQLiteTools.GetDataProvider(SQLiteProvider.System))
            {
                ConnectionString = connectionString
            };
        }

        /// <summary>
        /// Gets a new connection.
        /// </summary>
        public DataConnection GetConnection()
        {
            // Each call creates a new connection. The caller owns it and must dispose it.
            return new DataConnection(m_dataProvider.Value, ConnectionString);
        }

        /// <summary>
        /// Gets a new context.
        /// </summary>
        public DataContext GetContext()
        {
            // Each call creates a new context. The caller owns it and must dispose it.
            return new DataContext(m_dataProvider.Value, ConnectionString);
        }
    }
}
