using System;
using System.Data;

namespace HIT.Data.Conversation
{
    internal class DataRowMapper<T> : AbstractDataMapper<T> where T : new()
    {
        public DataRowMapper()
        { }

        /// <summary>
        /// Only columns that have an entry in Mappings are applied, in column order. Columns with
        /// no entry and mappings with no column are both skipped silently. Column names match the keys
        /// ignoring case, as Access column names do.
        /// </summary>
        public T Create(DataRow row)
        {
            T instance = Create();

            foreach (var column in row.Table.Columns)
            {
                Action<DataRow, string, T> mapping;
                if (Mappings.TryGetValue(((DataColumn)column).ColumnName, out mapping))
                {
                    mapping(row, ((DataColumn)column).ColumnName, instance);
                }
            }

            return instance;
        }
    }
}
