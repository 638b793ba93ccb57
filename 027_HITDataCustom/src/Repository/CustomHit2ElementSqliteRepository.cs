/*
 * Older repository over the same TAB_ELEMENTS table that reaches SQLite through ADO.NET directly.
 * Each enumeration fills a DataSet from the table and converts every row with
 * Hit2DataElement.FromDataRow. Add, Remove and Update only queue a command in m_pendingChanges.
 * Nothing reaches the database until Submit runs the queue in one transaction and empties it.
 */
using HIT.Contract;
using HIT.Data.Custom.Elements;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.Linq;

namespace HIT.Data.Custom.Repository
{
    // 2020-01-25 Mapping und Verwaltungsfunktion zu Mischen ist keine gute Idee
    [Obsolete("Mapping und Verwaltungsfunktion zu Mischen ist keine gute Idee")]
    internal class CustomHit2ElementSqliteRepository : IRepository<Hit2DataElement>
    {
        private readonly SQLiteConnection m_connection;
        /// <summary>
        /// Filled by Add, Remove and Update and drained by Submit, which disposes each command it
        /// runs.
        /// </summary>
        private readonly List<SQLiteCommand> m_pendingChanges = new List<SQLiteCommand>();

        public CustomHit2ElementSqliteRepository(SQLiteConnection connection)
        {
            if (connection == null)
            {
                throw new ArgumentNullException(nameof(connection));
            }

            m_connection = connection;
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }

        public IEnumerator<Hit2DataElement> GetEnumerator()
        {
            var query = "Select * From TAB_ELEMENTS";
            // The adapter opens a closed connection for Fill and closes it again afterwards.
            var adapter = new SQLiteDataAdapter(new SQLiteCommand(query, m_connection));
            var ds = new DataSet();
            try
            {
                adapter.Fill(ds);
            }
            catch (Exception)
            {
                // Da nachgeliefert TAB_ELEMENTS noch nicht vorhanden
            }

            // If Fill failed because TAB_ELEMENTS is missing, the DataSet has no tables and
            // an empty list is returned.
            var rows = ds.Tables.OfType<DataTable>().FirstOrDefault()?.Rows.OfType<DataRow>().ToList() ?? new List<DataRow>();
            return rows.ConvertAll(Hit2DataElement.FromDataRow).GetEnumerator();
        }

        public void Add(Hit2DataElement item)
        {
            if (item is null)
            {
                throw new ArgumentNullException(nameof(item));
            }

            var command = new SQLiteCommand($"");

            // Nothing is written here; the command waits in the queue until Submit.
            m_pendingChanges.Add(command);
        }

        public void Remove(Hit2DataElement item)
        {
            if (item is null)
            {
                throw new ArgumentNullException(nameof(item));
            }

            var command = new SQLiteCommand($"");

            m_pendingChanges.Add(command);
        }

        public void Update(Hit2DataElement item)
        {
            if (item is null)
            {
                throw new ArgumentNullException(nameof(item));
            }

            var command = new SQLiteCommand($"");

            m_pendingChanges.Add(command);
        }

        public void Submit()
        {
            // BeginTransaction needs m_connection to be open, and unlike the adapter in
            // GetEnumerator, nothing here opens it.
            using (var transaction = m_connection.BeginTransaction())
            {
                try
                {
                    // Commands run in the order they were queued; with an empty queue, an empty
                    // transaction is committed.
                    foreach (var i in m_pendingChanges)
                    {
                        using (i)
                        {
                            // Each command is bound to the transaction before it runs, so all
                            // queued changes commit or roll back together.
                            i.Transaction = transaction;
                            i.ExecuteNonQuery();
                        }
                    }

                    transaction.Commit();
                    // Cleared after Commit; after a rollback the queue is cleared as well.
                    m_pendingChanges.Clear();
                }
                catch (Exception)
                {
                    // The exception is passed on to the caller after the rollback.
                    transaction.Rollback();
                    // Commands queued after the failing one are dropped without being run.
                    m_pendingChanges.Clear();
                    throw;
                }
            }
        }
    }
}
