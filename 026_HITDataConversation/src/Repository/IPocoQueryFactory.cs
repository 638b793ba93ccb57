using HIT.Data.Elements.Poco;

namespace HIT.Data.Conversation.Repository
{
    /// <summary>
    /// Fabrik um Datenbankqueries zu erstellen.
    /// </summary>
    internal interface IPocoQueryFactory<T> where T : AbstractPocoBase, new()
    {
        /// <summary>
        /// Query für Select
        /// </summary>
        /// <returns>query</returns>
        string GetSelectQuery();

        /// <summary>
        /// Query für Select elements anhand der Parameter
        /// </summary>
        /// <param name="builder">Parameter</param>
        /// <returns>Query</returns>
        string GetSelectQuery(PocoPredicateBuilder builder);

        /// <summary>
        /// Query für Insert
        /// </summary>
        /// <param name="item">Element</param>
        /// <returns>Query</returns>
        string GetInsertQuery(T item);

        /// <summary>
        /// Query für Update
        /// </summary>
        /// <param name="item">Element</param>
        /// <returns>query</returns>
        string GetUpdateQuery(T item);

        /// <summary>
        /// Query für Remove By Id
        /// </summary>
        /// <param name="id">Id</param>
        /// <returns>Query</returns>
        string GetRemoveByIdQuery(int id);
    }

}
