/*
 * Creates a fresh LanguageService each time the loader asks this factory for one.
 */
using SellaVia.Common;

namespace HIT.Services.Factories
{
    public class LanguageServiceFactory : IServiceFactory
    {
        public IService CreateService()
        {
            return new LanguageService();
        }
    }
}
