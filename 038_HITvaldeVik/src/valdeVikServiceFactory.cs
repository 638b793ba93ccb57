using SellaVia.Common;
using HIT.Project;
namespace HIT.valdeVik
{
    class valdeVikServiceFactory:IServiceFactory
    {
        public valdeVikServiceFactory()
        {
        }

        public IService CreateService()
        {
            // Each call returns a new valdeVikService; instances are never shared.
            return new valdeVikService();
        }
        
    }
}
