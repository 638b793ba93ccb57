/*
 * Gives the path of Mb.Layout.xml in the HIT folder under local application data, beside the
 * default provider's file.
 */
using System;
using System.IO;

namespace HIT.Windows.Docking.Config
{
    class MbLayoutFileProvider : IConfigFilePathProvider
    {
        public MbLayoutFileProvider()
        {

        }
        public string ConfigFilePath
        {
            get { return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "HIT", "Mb.Layout.xml"); }
        }
    }
}
