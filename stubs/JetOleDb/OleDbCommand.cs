// Stand-in for System.Data.OleDb (Jet 4.0 OLE DB provider): commands, parameters, reader and adapter on SQLite.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.SQLite;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;

namespace JetOleDb
{
    /// <summary>
    /// Only three of the provider's types are defined here, with the same numbers as in
    /// System.Data.OleDb, which defines many more.
    /// </summary>
    public enum OleDbType
    {
        Integer = 3,
        Double = 5,
        VarChar = 200,
    }

    /// <summary>
    /// Parameters bind by position, as in Jet: to the "?" markers in order, or to the distinct "@name" markers in
    /// their order of first appearance. CommandType.StoredProcedure runs the saved query of that name, whose SQL the
    /// file keeps in the table SavedQueries(Name, Parameters, Sql), Parameters naming its "@" parameters in order.
    /// </summary>
    public sealed class OleDbCommand : DbCommand
    {
        internal const string SavedQueryTable = "SavedQueries";
        private readonly OleDbParameterCollection m_parameters = new OleDbParameterCollection();

        public OleDbCommand() { }
        public OleDbCommand(string cmdText) { CommandText = cmdText; }
        public OleDbCommand(string cmdText, OleDbConnection connection) { CommandText = cmdText; Connection = connection; }

        public override string CommandText { get; set; }
        /// <summary>
        /// The timeout is stored but never handed to the SQLite command that runs, whereas
        /// System.Data.OleDb applies it to the provider command.
        /// </summary>
        public override int CommandTimeout { get; set; } = 30;
        public override CommandType CommandType { get; set; } = CommandType.Text;
        public override bool DesignTimeVisible { get; set; }
        public override UpdateRowSource UpdatedRowSource { get; set; }
        public new OleDbConnection Connection { get; set; }
        public new OleDbParameterCollection Parameters => m_parameters;

        protected override DbConnection DbConnection { get => Connection; set => Connection = (OleDbConnection)value; }
        protected override DbParameterCollection DbParameterCollection => m_parameters;
        /// <summary>
        /// The transaction reads as null and a value set is dropped, unlike System.Data.OleDb,
        /// whose command keeps the transaction it is given.
        /// </summary>
        protected override DbTransaction DbTransaction { get => null; set { } }

        /// <summary>
        /// Cancel and Prepare do nothing here; in System.Data.OleDb they ask the provider to cancel
        /// a running command and to prepare the command.
        /// </summary>
        public override void Cancel() { }
        public override void Prepare() { }
        protected override DbParameter CreateDbParameter() => new OleDbParameter();

        public override int ExecuteNonQuery() { using (var command = CreateInner()) return Run(() => command.ExecuteNonQuery()); }
        public override object ExecuteScalar() { using (var command = CreateInner()) return Run(() => command.ExecuteScalar()); }
        public new OleDbDataReader ExecuteReader() => ExecuteReader(CommandBehavior.Default);
        public new OleDbDataReader ExecuteReader(CommandBehavior behavior)
        {
            var command = CreateInner();
            return new OleDbDataReader(Run(() => command.ExecuteReader(behavior)));
        }
        protected override DbDataReader ExecuteDbDataReader(CommandBehavior behavior) => ExecuteReader(behavior);

        private static T Run<T>(Func<T> action)
        {
            try { return action(); }
            catch (SQLiteException ex) { throw new OleDbException(ex.Message, ex); }
        }

        private SQLiteCommand CreateInner()
        {
            if (Connection == null || Connection.State != ConnectionState.Open)
                throw new InvalidOperationException("ExecuteReader requires an open and available Connection.");
            var command = Connection.Inner.CreateCommand();
            List<string> names;
            if (CommandType == CommandType.StoredProcedure)
            {
                string declared;
                command.CommandText = SavedQuerySql(CommandText, out declared);
                names = string.IsNullOrEmpty(declared) ? new List<string>() : declared.Split(',').Select(n => n.Trim()).ToList();
            }
            else
            {
                command.CommandText = ToSqlite(CommandText ?? string.Empty);
                names = NamedMarkers(command.CommandText);
            }
            int count = names.Count > 0 ? names.Count : command.CommandText.Count(c => c == '?');
            if (m_parameters.Count < count)
                throw new OleDbException("No value given for one or more required parameters.", null);
            for (int i = 0; i < count; i++)
            {
                var value = m_parameters[i].Value;
                if (value is Enum) value = Convert.ToInt64(value);
                command.Parameters.Add(names.Count > 0 ? new SQLiteParameter(names[i], value ?? DBNull.Value) : new SQLiteParameter { Value = value ?? DBNull.Value });
            }
            return command;
        }

        /// <summary>Jet SQL that SQLite reads otherwise: the column name Index after a dot, a number run into AND/OR ("100AND"), and the function ISNULL(value).</summary>
        private static string ToSqlite(string sql)
        {
            sql = Regex.Replace(sql, @"\.(Index)\b", ".[$1]", RegexOptions.IgnoreCase);
            sql = Regex.Replace(sql, @"\b(\d+)(AND|OR)\b", "$1 $2", RegexOptions.IgnoreCase);
            return Regex.Replace(sql, @"\bISNULL\s*\(", JetIsNull.Name + "(", RegexOptions.IgnoreCase);
        }

        private string SavedQuerySql(string name, out string parameters)
        {
            using (var command = Connection.Inner.CreateCommand())
            {
                command.CommandText = "SELECT Sql, Parameters FROM " + SavedQueryTable + " WHERE Name = @name";
                command.Parameters.AddWithValue("@name", name);
                using (var reader = Run(() => command.ExecuteReader()))
                {
                    if (!reader.Read()) throw new OleDbException("The Microsoft Jet database engine cannot find the input table or query '" + name + "'.", null);
                    parameters = reader.IsDBNull(1) ? null : reader.GetString(1);
                    return reader.GetString(0);
                }
            }
        }

        /// <summary>The distinct @name markers outside quoted text and [identifiers], in their order of first appearance.</summary>
        private static List<string> NamedMarkers(string sql)
        {
            var names = new List<string>();
            for (int i = 0; i < sql.Length; i++)
            {
                char c = sql[i];
                if (c == '\'' || c == '"' || c == '[')
                {
                    char close = c == '[' ? ']' : c;
                    i = sql.IndexOf(close, i + 1);
                    if (i < 0) break;
                }
                else if (c == '@')
                {
                    var name = new StringBuilder("@");
                    while (i + 1 < sql.Length && (char.IsLetterOrDigit(sql[i + 1]) || sql[i + 1] == '_')) name.Append(sql[++i]);
                    if (name.Length > 1 && !names.Contains(name.ToString(), StringComparer.OrdinalIgnoreCase)) names.Add(name.ToString());
                }
            }
            return names;
        }
    }

    public sealed class OleDbParameter : DbParameter
    {
        /// <summary>
        /// The type stays VarChar until it is set and does not follow Value, unlike
        /// System.Data.OleDb, which infers the type from the value when none was set.
        /// </summary>
        private OleDbType m_type = OleDbType.VarChar;

        public OleDbParameter() { }
        public OleDbParameter(string name, object value) { ParameterName = name; Value = value; }
        public OleDbParameter(string name, OleDbType dataType) { ParameterName = name; OleDbType = dataType; }

        public OleDbType OleDbType
        {
            get { return m_type; }
            set { m_type = value; }
        }

        public override DbType DbType
        {
            get { return m_type == OleDbType.Integer ? DbType.Int32 : m_type == OleDbType.Double ? DbType.Double : DbType.AnsiString; }
            // Every DbType other than Int32 and Double becomes VarChar here, where
            // System.Data.OleDb maps each DbType to a matching OleDbType.
            set { m_type = value == DbType.Int32 ? OleDbType.Integer : value == DbType.Double ? OleDbType.Double : OleDbType.VarChar; }
        }

        public override ParameterDirection Direction { get; set; } = ParameterDirection.Input;
        public override bool IsNullable { get; set; }
        public override string ParameterName { get; set; } = string.Empty;
        public override int Size { get; set; }
        public override string SourceColumn { get; set; } = string.Empty;
        public override bool SourceColumnNullMapping { get; set; }
        public override object Value { get; set; }
        public override void ResetDbType() { m_type = OleDbType.VarChar; }
    }

    public sealed class OleDbParameterCollection : DbParameterCollection
    {
        private readonly List<OleDbParameter> m_items = new List<OleDbParameter>();

        public OleDbParameter Add(OleDbParameter value) { m_items.Add(value); return value; }
        public OleDbParameter AddWithValue(string parameterName, object value) => Add(new OleDbParameter(parameterName, value));
        public new OleDbParameter this[int index] { get => m_items[index]; set => m_items[index] = value; }

        public override int Count => m_items.Count;
        public override object SyncRoot => ((ICollection)m_items).SyncRoot;
        public override int Add(object value) { m_items.Add((OleDbParameter)value); return m_items.Count - 1; }
        public override void AddRange(Array values) { foreach (var value in values) Add(value); }
        public override void Clear() => m_items.Clear();
        public override bool Contains(object value) => m_items.Contains(value as OleDbParameter);
        public override bool Contains(string value) => IndexOf(value) >= 0;
        public override void CopyTo(Array array, int index) => ((ICollection)m_items).CopyTo(array, index);
        public override IEnumerator GetEnumerator() => m_items.GetEnumerator();
        public override int IndexOf(object value) => m_items.IndexOf(value as OleDbParameter);
        public override int IndexOf(string parameterName) => m_items.FindIndex(p => string.Equals(p.ParameterName, parameterName, StringComparison.OrdinalIgnoreCase));
        public override void Insert(int index, object value) => m_items.Insert(index, (OleDbParameter)value);
        public override void Remove(object value) => m_items.Remove(value as OleDbParameter);
        public override void RemoveAt(int index) => m_items.RemoveAt(index);
        public override void RemoveAt(string parameterName) => m_items.RemoveAt(IndexOf(parameterName));
        protected override DbParameter GetParameter(int index) => m_items[index];
        protected override DbParameter GetParameter(string parameterName) => m_items[IndexOf(parameterName)];
        protected override void SetParameter(int index, DbParameter value) => m_items[index] = (OleDbParameter)value;
        protected override void SetParameter(string parameterName, DbParameter value) => m_items[IndexOf(parameterName)] = (OleDbParameter)value;
    }

    /// <summary>
    /// Reads as Jet does: a column name that occurs more than once in a result is "Table.Column", and an integer
    /// computed by the query (MAX(ID), COUNT(*)) is a Long (Int32), where SQLite gives Int64.
    /// </summary>
    public sealed class OleDbDataReader : DbDataReader
    {
        private readonly SQLiteDataReader m_inner;
        private readonly bool[] m_computedLong;

        internal OleDbDataReader(SQLiteDataReader inner)
        {
            m_inner = inner;
            m_computedLong = Enumerable.Range(0, inner.FieldCount)
                .Select(i => inner.GetDataTypeName(i) == string.Empty && inner.GetFieldType(i) == typeof(long)).ToArray();
        }

        public override string GetName(int ordinal)
        {
            string name = m_inner.GetName(ordinal);
            for (int i = 0; i < m_inner.FieldCount; i++)
                if (i != ordinal && string.Equals(m_inner.GetName(i), name, StringComparison.OrdinalIgnoreCase))
                    return m_inner.GetTableName(ordinal) + "." + name;
            return name;
        }

        public override int GetOrdinal(string name)
        {
            for (int i = 0; i < FieldCount; i++)
                if (string.Equals(GetName(i), name, StringComparison.OrdinalIgnoreCase)) return i;
            return m_inner.GetOrdinal(name);
        }

        public override object this[int ordinal] => GetValue(ordinal);
        public override object this[string name] => GetValue(GetOrdinal(name));
        public override int Depth => m_inner.Depth;
        public override int FieldCount => m_inner.FieldCount;
        public override bool HasRows => m_inner.HasRows;
        public override bool IsClosed => m_inner.IsClosed;
        public override int RecordsAffected => m_inner.RecordsAffected;
        public override bool GetBoolean(int ordinal) => m_inner.GetBoolean(ordinal);
        public override byte GetByte(int ordinal) => m_inner.GetByte(ordinal);
        public override long GetBytes(int ordinal, long dataOffset, byte[] buffer, int bufferOffset, int length) => m_inner.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length);
        public override char GetChar(int ordinal) => m_inner.GetChar(ordinal);
        public override long GetChars(int ordinal, long dataOffset, char[] buffer, int bufferOffset, int length) => m_inner.GetChars(ordinal, dataOffset, buffer, bufferOffset, length);
        public override string GetDataTypeName(int ordinal) => m_inner.GetDataTypeName(ordinal);
        public override DateTime GetDateTime(int ordinal) => m_inner.GetDateTime(ordinal);
        public override decimal GetDecimal(int ordinal) => m_inner.GetDecimal(ordinal);
        public override double GetDouble(int ordinal) => m_inner.GetDouble(ordinal);
        public override IEnumerator GetEnumerator() => new DbEnumerator(this);
        public override Type GetFieldType(int ordinal) => m_computedLong[ordinal] ? typeof(int) : m_inner.GetFieldType(ordinal);
        public override float GetFloat(int ordinal) => m_inner.GetFloat(ordinal);
        public override Guid GetGuid(int ordinal) => m_inner.GetGuid(ordinal);
        public override short GetInt16(int ordinal) => m_inner.GetInt16(ordinal);
        public override int GetInt32(int ordinal) => m_inner.GetInt32(ordinal);
        public override long GetInt64(int ordinal) => m_inner.GetInt64(ordinal);
        public override DataTable GetSchemaTable()
        {
            var schema = m_inner.GetSchemaTable();
            for (int i = 0; i < FieldCount; i++)
            {
                if (m_computedLong[i]) schema.Rows[i][SchemaTableColumn.DataType] = typeof(int);
                schema.Rows[i][SchemaTableColumn.ColumnName] = GetName(i);
            }
            return schema;
        }
        public override string GetString(int ordinal) => m_inner.GetString(ordinal);
        public override object GetValue(int ordinal)
        {
            var value = m_inner.GetValue(ordinal);
            return m_computedLong[ordinal] && value is long ? (object)Convert.ToInt32(value) : value;
        }

        public override int GetValues(object[] values)
        {
            int count = Math.Min(values.Length, FieldCount);
            for (int i = 0; i < count; i++) values[i] = GetValue(i);
            return count;
        }
        public override bool IsDBNull(int ordinal) => m_inner.IsDBNull(ordinal);
        public override bool NextResult() => m_inner.NextResult();
        public override bool Read() => m_inner.Read();
        public override void Close() => m_inner.Close();
    }

    public sealed class OleDbDataAdapter : DbDataAdapter
    {
        public OleDbDataAdapter() { }
        public OleDbDataAdapter(OleDbCommand selectCommand) { SelectCommand = selectCommand; }
        public OleDbDataAdapter(string selectCommandText, OleDbConnection selectConnection) { SelectCommand = new OleDbCommand(selectCommandText, selectConnection); }

        /// <summary>
        /// Only the select command is typed as OleDbCommand here; System.Data.OleDb also does so
        /// for the insert, update and delete commands.
        /// </summary>
        public new OleDbCommand SelectCommand
        {
            get { return (OleDbCommand)base.SelectCommand; }
            set { base.SelectCommand = value; }
        }
    }
}
