/*
 * Gives the layout as a stream over a resource embedded in the assembly that defines the concrete
 * subclass.
 */
using System.IO;

namespace HIT.Windows.Docking.Config
{
	internal abstract class AbstractResourceStreamProvider : ILayoutStreamProvider
    {
        private readonly string m_manifestResourceStreamName;

        protected AbstractResourceStreamProvider(string manifestResourceStreamName)
        {
            m_manifestResourceStreamName = manifestResourceStreamName;
        }

        public Stream LayoutStream
        {
            // Returns null when no resource has this name, so callers get null rather than an
            // exception.
            get { return GetType().Assembly.GetManifestResourceStream(m_manifestResourceStreamName); }
        }
    }
}
