using System.Data;
using System.Data.Common;
using System.Data.SQLite;
using FentaVan.Extensions;
using HIT.Data.Elements;

namespace HIT.Data.Conversation
{
    /// <summary>
    /// Dataset Provider für die Hit Bauteildatenbank V2
    /// </summary>
    public interface IHit2DatasetProvider
    {
        /// <summary>
        /// Connection zur Datenbank
        /// </summary>
        DbConnection Connection { get; }

        /// <summary>
        /// Liefert das DataSet.
        /// </summary>
        /// <returns>Erstelltes DataSet</returns>
        DataSet GetDataSet();
    }

}
