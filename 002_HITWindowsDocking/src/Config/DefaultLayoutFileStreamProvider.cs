/*
 * Reads the layout from the file path that the local app data provider gives.
 */
namespace HIT.Windows.Docking.Config
{
	internal class DefaultLayoutFileStreamProvider : AbstractFileStreamProvider
    {
        public DefaultLayoutFileStreamProvider() : base(new LocalAppDataConfigFileProvider().ConfigFilePath) { }
    }
}
