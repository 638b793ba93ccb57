/*
 * Reads the default layout from a resource embedded in this assembly.
 */
namespace HIT.Windows.Docking.Config
{
	internal class DefaultLayoutResourceStreamProvider : AbstractResourceStreamProvider
    {
        public DefaultLayoutResourceStreamProvider() : base("HIT.Windows.Docking.Config.Docking.xml") { }
    }
}
