/*
 * Stores concrete HIT2 data elements in a database through LinqToDB, using the data connection
 * type DbHit2DataElement. Enumerating the repository reads its Elements table, while Add, Remove
 * and Update each send one insert, delete or update statement. The repository owns the data source
 * and disposes it.
 */
using HIT.Contract;
using HIT.Data.Custom.Elements;
using HIT.Data.Custom.Mapping;
using LinqToDB;
using System;
using System.Collections;
using System.Collections.Generic;

namespace HIT.Data.Custom.Repository
{
    internal sealed class CustomHit2ElementLinqToDbRepository : IRepository<Hit2DataElement>
    {
        /// <summary>
        /// Never null after construction.
        /// </summary>
        readonly DbHit2DataElement m_dataSource;
        bool m_isDisposed = false;

        #region Construction
        public CustomHit2ElementLinqToDbRepository(DbHit2DataElement dataSource)
        {
            if (dataSource == null)
                throw new ArgumentNullException("dataSource");

            this.m_dataSource = dataSource;
        }

        ~CustomHit2ElementLinqToDbRepository()
        {
            this.Dispose(false);
        }
        #endregion

        #region IDisposable 成员
        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }
        #endregion

        #region IEnumerable 成员
        IEnumerator IEnumerable.GetEnumerator()
        {
            return this.GetEnumerator();
        }

        public IEnumerator<Hit2DataElement> GetEnumerator()
        {
            // Enumerating a LinqToDB table runs a new query each time, so every enumeration
            // reflects the current rows.
            return this.m_dataSource.Elements.GetEnumerator();
        }
        #endregion

        #region IRepository 成员
        public void Add(Hit2DataElement item)
        {
            // The LinqToDB insert extension writes the row straight away rather than queuing it.
            this.m_dataSource.Insert(item);
        }

        public void Remove(Hit2DataElement item)
        {
            // Rows are matched by the mapped primary key of item.
            this.m_dataSource.Delete(item);
        }

        public void Update(Hit2DataElement item)
        {
            this.m_dataSource.Update(item);
        }

        public void Submit()
        {
            
        }
        #endregion

        #region Support method
        private void Dispose(bool disposing)
        {
            if (this.m_isDisposed)
                return;

            if (disposing)
            {
                // Only the Dispose path releases the data source; the finalizer path skips it.
                if (this.m_dataSource != null)
                {
                    this.m_dataSource.Dispose();
                }
            }

            this.m_isDisposed = true;
        }
        #endregion
    }
}
