/*
 * Two path providers for layout files: one under a HIT folder in local application data, and one
 * directly in the roaming application data folder. Both build the path again on each read.
 */
using System;
using System.IO;

namespace HIT.Windows.Docking.Config
{
    class LocalAppDataConfigFileProvider : IConfigFilePathProvider
     {
        public LocalAppDataConfigFileProvider()
        {           
        }

        public string ConfigFilePath
        {
            get { return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "HIT", "Layout.xml"); }
        }
    }

    class AppDataConfigFileProvider : IConfigFilePathProvider
    {
        public AppDataConfigFileProvider()
        {           
        }

        public string ConfigFilePath
        {
            get { return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Docking.xml"); }
        }
    }
}
