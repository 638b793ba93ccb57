// Stand-in for System.Data.OleDb (Jet 4.0 OLE DB provider): the connection runs on a SQLite file.
using System;
using System.Data;
using System.Data.Common;
using System.Data.SQLite;

namespace JetOleDb
{
    /// <summary>A Jet connection string's "Data Source" names the SQLite file; provider and Jet password are accepted and not checked.</summary>
    public sealed class OleDbConnection : DbConnection
    {
        private string m_connectionString = string.Empty;
        internal readonly SQLiteConnection Inner = new SQLiteConnection();

        static OleDbConnection() { SQLiteFunction.RegisterFunction(typeof(JetIsNull)); }

        public OleDbConnection() { }
        public OleDbConnection(string connectionString) { ConnectionString = connectionString; }

        public override string ConnectionString
        {
            get { return m_connectionString; }
            set
            {
                m_connectionString = value ?? string.Empty;
                var builder = new OleDbConnectionStringBuilder(m_connectionString);
                Inner.ConnectionString = new SQLiteConnectionStringBuilder { DataSource = builder.DataSource, FailIfMissing = true }.ConnectionString;
            }
        }

        public override string DataSource => new OleDbConnectionStringBuilder(m_connectionString).DataSource;
        public override string Database => string.Empty;
        public override string ServerVersion => Inner.ServerVersion;
        public override ConnectionState State => Inner.State;

        public override void Open()
        {
            try { Inner.Open(); }
            catch (SQLiteException ex)
            {
                throw new OleDbException(System.IO.File.Exists(DataSource) ? ex.Message : "Could not find file '" + DataSource + "'.", ex);
            }
        }

        public override void Close() => Inner.Close();
        public override void ChangeDatabase(string databaseName) => throw new NotSupportedException();
        protected override DbTransaction BeginDbTransaction(IsolationLevel isolationLevel) => throw new NotSupportedException();
        public new OleDbCommand CreateCommand() => new OleDbCommand(null, this);
        protected override DbCommand CreateDbCommand() => CreateCommand();

        /// <summary>"Tables" lists the user tables as Jet does (TABLE_NAME in column 2, TABLE_TYPE "TABLE"), filtered by the name and type restrictions.</summary>
        public override DataTable GetSchema(string collectionName, string[] restrictionValues)
        {
            if (!string.Equals(collectionName, "Tables", StringComparison.OrdinalIgnoreCase)) return Inner.GetSchema(collectionName, restrictionValues);
            var table = new DataTable("Tables");
            foreach (var column in new[] { "TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "TABLE_TYPE" }) table.Columns.Add(column, typeof(string));
            string name = restrictionValues != null && restrictionValues.Length > 2 ? restrictionValues[2] : null;
            string type = restrictionValues != null && restrictionValues.Length > 3 ? restrictionValues[3] : null;
            if (type != null && !string.Equals(type, "TABLE", StringComparison.OrdinalIgnoreCase)) return table;
            using (var command = Inner.CreateCommand())
            {
                command.CommandText = "SELECT name FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite%' AND name <> '" + OleDbCommand.SavedQueryTable + "' AND (@name IS NULL OR name = @name) ORDER BY name";
                command.Parameters.AddWithValue("@name", name);
                using (var reader = command.ExecuteReader())
                    while (reader.Read()) table.Rows.Add(null, null, reader.GetString(0), "TABLE");
            }
            return table;
        }

        public override DataTable GetSchema(string collectionName) => GetSchema(collectionName, null);

        protected override void Dispose(bool disposing)
        {
            if (disposing) Inner.Dispose();
            base.Dispose(disposing);
        }
    }

    /// <summary>Jet's one-argument ISNULL(value); ISNULL is an operator in SQLite, so commands call it under this name.</summary>
    [SQLiteFunction(Name = Name, Arguments = 1, FuncType = FunctionType.Scalar)]
    internal sealed class JetIsNull : SQLiteFunction
    {
        internal const string Name = "JET_ISNULL";

        public override object Invoke(object[] args) => args[0] == null || args[0] is DBNull;
    }

    public sealed class OleDbConnectionStringBuilder : DbConnectionStringBuilder
    {
        public OleDbConnectionStringBuilder() { }
        public OleDbConnectionStringBuilder(string connectionString) { ConnectionString = connectionString; }

        public string Provider
        {
            get { return TryGetValue("Provider", out object value) ? (string)value : string.Empty; }
            set { this["Provider"] = value; }
        }

        public string DataSource
        {
            get { return TryGetValue("Data Source", out object value) ? (string)value : string.Empty; }
            set { this["Data Source"] = value; }
        }
    }

    public sealed class OleDbException : DbException
    {
        public OleDbException(string message, Exception innerException) : base(message, innerException) { }
    }
}
