/*
 * Gives the layout as a read-only file stream. Each read opens a new stream, which the caller must
 * dispose, and a missing file throws.
 */
using System.IO;

namespace HIT.Windows.Docking.Config
{
	internal abstract class AbstractFileStreamProvider : ILayoutStreamProvider
    {
        private readonly string m_fileName;

        protected AbstractFileStreamProvider(string fileName)
        {
            m_fileName = fileName;
        }

        public Stream LayoutStream
        {
            get { return File.OpenRead(m_fileName); }
        }
    }
}
