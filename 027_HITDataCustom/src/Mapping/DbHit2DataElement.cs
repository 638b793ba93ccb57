/*
 * LinqToDB data context on an existing ADO.NET connection that exposes TAB_ELEMENTS as the
 * Elements table.
 */
using HIT.Data.Custom.Elements;
using LinqToDB;
using LinqToDB.Data;
using LinqToDB.DataProvider;
using System.Data;

namespace HIT.Data.Custom.Mapping
{
    internal class DbHit2DataElement : DataConnection
    {
        /// <summary>
        /// connection must be a DbConnection, otherwise the cast throws InvalidCastException.
        /// </summary>
        public DbHit2DataElement(IDataProvider dataProvider, IDbConnection connection)
            : base(new DataOptions().UseConnection(dataProvider, (System.Data.Common.DbConnection)connection))
        {
        }

        public ITable<Hit2DataElement> Elements => this.GetTable<Hit2DataElement>();
    }
}
