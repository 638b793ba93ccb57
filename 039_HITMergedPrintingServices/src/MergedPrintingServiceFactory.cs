using FentaVan;
using SellaVia.Common;

namespace HIT.MergedPrinting.Services
{
    /// <summary>
    /// Factory for MergedPrintingService
    /// </summary>
    public class MergedPrintingServiceFactory : IServiceFactory
    {
        /// <summary>
        /// Create a new instance of MergedPrintingService.
        /// </summary>
        public IService CreateService()
        {
            // Each call creates a separate instance with its own worker and positions.
            return new MergedPrintingService();
        }
    }
}
