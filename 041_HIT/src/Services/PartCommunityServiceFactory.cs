/*
 * Lets the host create the PartCommunityService; each CreateService call returns a new instance.
 */
using SellaVia.Common;

namespace HIT.Services
{
    public class PartCommunityServiceFactory : IServiceFactory
    {
        public PartCommunityServiceFactory()
        {
        }

        public IService CreateService()
        {
            return new PartCommunityService();
        }
    }
}
