/*
 * Reads the Mb layout from a resource embedded in this assembly.
 */
namespace HIT.Windows.Docking.Config
{
	internal class MbLayoutResourceStreamProvider : AbstractResourceStreamProvider
    {
        public MbLayoutResourceStreamProvider() : base("HIT.Windows.Docking.Config.Mb.Layout.xml") { }
    }
}
