/*
 * Reads the layout from the file path that the Mb provider gives.
 */
namespace HIT.Windows.Docking.Config
{
	internal class MbLayoutFileStreamProvider : AbstractFileStreamProvider
    {
        public MbLayoutFileStreamProvider() : base(new MbLayoutFileProvider().ConfigFilePath) { }
    }
}
