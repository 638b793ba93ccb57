using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using HIT.Data.Conversation;

namespace HIT.Data.Elements.Poco
{
    /// <summary>
    /// Reads the catalogue records (element, bar diameters and height) of a design-code database.
    /// </summary>
    public static class PocoPredicateProvider
    {
        /// <summary>One builder per height row of the database, without concrete and resistances.</summary>
        public static Task<List<PocoPredicateBuilder>> QueryDataBaseAsync(string dataBase)
        {
            return Task.Run(() =>
            {
                var context = new PocoContext(new MdbHit2DatasetProvider(dataBase).Connection);
                return context.GetRepository<Hit2Height>().Select(h => h.AsPocoPredicateBuilder()).ToList();
            });
        }
    }
}
