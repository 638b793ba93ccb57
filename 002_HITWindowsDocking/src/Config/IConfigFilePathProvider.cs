/*
 * Supplies the layout file path that the load commands read and test for existence.
 */
namespace HIT.Windows.Docking.Config
{
    public interface IConfigFilePathProvider
    {
        string ConfigFilePath { get; }
    }
}
