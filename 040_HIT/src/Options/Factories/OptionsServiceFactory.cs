using SellaVia.Common;
using HIT.Options.Services;

namespace HIT.Options.Factories {
    public class OptionsServiceFactory : IServiceFactory {
        /// <summary>
        /// Create and add a <see cref="OptionsService"/>.
        /// </summary>
        public IService CreateService() {
            // A new instance reads its settings in the constructor, so each call loads the stored
            // values again.
            return new OptionsService();
        }
    }
}
