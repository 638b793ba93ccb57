/*
 * Creates a new TestWriterService on each call.
 */
using SellaVia.Common;

namespace HIT.TestWriter
{
    public class TestWriterServiceFactory : IServiceFactory
    {
        #region IServiceFactory Members

        public IService CreateService()
        {
            return new TestWriterService();
        }

        #endregion
    }
}
