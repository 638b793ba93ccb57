/*
 * Hands out HIT, HT and SC search objects through their contract interfaces, creating a new
 * connection object on each call. Each is built from a connection string, and the HIT search can
 * also be built from an existing connection.
 */
namespace HIT.Data
{
    using System.Data;
    using HIT.Contract;

    public static class SearchFactory
    {
        public static IHitSearch CreateHitSearch(string connectionString)
        {
            return new HitSearchConnection(connectionString);
        }

        public static IHitSearch CreateHitSearch(IDbConnection connection)
        {
            return new HitSearchConnection(connection);
        }

        public static IHtSearch CreateHtSearch(string connectionString)
        {
            return new HtSearchConnection(connectionString);
        }

        public static IScSearch CreateScSearch(string connectionString)
        {
            return new ScSearchConnection(connectionString);
        }
    }
}
