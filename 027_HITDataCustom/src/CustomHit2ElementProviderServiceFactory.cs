/*
 * Service factory that returns a new CustomHit2ElementProviderService on each CreateService call.
 */
using SellaVia.Common;

namespace HIT.Data.Custom
{
    public class CustomHit2ElementProviderServiceFactory : IServiceFactory
    {
        public IService CreateService()
        {
            return new CustomHit2ElementProviderService();
        }
    }
}
