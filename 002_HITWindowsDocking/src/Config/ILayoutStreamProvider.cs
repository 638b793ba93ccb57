/*
 * Supplies a layout stream that LoadLayoutCommand passes to RadDock.LoadFromXml.
 */
using System.IO;

namespace HIT.Windows.Docking.Config
{
    public interface ILayoutStreamProvider
    {
        Stream LayoutStream
        {
            get;
        }
    }
}
