/*
 * Builds repositories for a database file path. CreateRepository uses the LinqToDB repository and
 * wraps it in CustomHit2ElementWrapperRepository to expose it as IRepository<IHit2DataElement>.
 */
using HIT.Contract;
using HIT.Data.Custom.Connection;
using HIT.Data.Custom.Elements;
using HIT.Data.Custom.Mapping;
using LinqToDB;
using LinqToDB.Data;
using LinqToDB.DataProvider.SQLite;
using System;
using System.Data.SQLite;

namespace HIT.Data.Custom.Repository
{
    internal class RepositoryFactory
    {
        /// <summary>
        /// DatabasePassword stays null on this private instance, and both connection routes pass
        /// that null on.
        /// </summary>
        private readonly ConnectionFactory m_connectionFactory = new ConnectionFactory();

        public RepositoryFactory()
        {
        }

        public IRepository<IHit2DataElement> CreateRepository(string path)
        {
            return new CustomHit2ElementWrapperRepository(this.createLinqToDbRepository(path));
        }

        [Obsolete("CustomHit2ElementSqliteRepository ist veraltet.")]
        protected IRepository<Hit2DataElement> createSqliteRepository(string path)
        {
            // The created flag is discarded here, so a new file gets no TAB_ELEMENTS table;
            // reading in the SQLite repository tolerates the missing table.
            var connection = m_connectionFactory.CreateConnection(path);
            return new CustomHit2ElementSqliteRepository(connection);
        }

        protected IRepository<Hit2DataElement> createLinqToDbRepository(string path)
        {
            var connection = m_connectionFactory.CreateConnection(path, out bool isNewCreated);
            var dataContext = new DbHit2DataElement(SQLiteTools.GetDataProvider(SQLiteProvider.System), connection);
            // Only a newly created file gets the table, so an existing file must already contain
            // TAB_ELEMENTS.
            if (isNewCreated)
            {
                dataContext.CreateTable<Hit2DataElement>();
            }

            return new CustomHit2ElementLinqToDbRepository(dataContext);
        }
    }
}
