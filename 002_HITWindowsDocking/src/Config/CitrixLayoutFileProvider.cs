/*
 * Works out the folder for Layout.xml. If a config file sits beside the executing assembly and
 * deserializes, its user path is used with environment variables expanded; otherwise the local
 * application data folder is used.
 */
using System;
using System.IO;
using System.Reflection;
using Citrix_TerminalServer_Config;

namespace HIT.Windows.Docking.Config
{
    class CitrixLayoutFileProvider : IConfigFilePathProvider
    {
        string citrixPath;

        public CitrixLayoutFileProvider()
        {
            string configFileName = "Dalnono_config.cfg";
            string exeDirPath = new FileInfo(Assembly.GetExecutingAssembly().Location).DirectoryName;

            if (File.Exists(Path.Combine(exeDirPath, configFileName)))
            {
                string configFilePath = Path.Combine(exeDirPath, configFileName);

                cConfigData data = cXML_Serializer.XMLDeSerialize<cConfigData>(configFilePath);

                // A null deserialization result falls back to the same folder as a missing config
                // file.
                if (data == null)
                    this.citrixPath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData);
                else
                    this.citrixPath = Environment.ExpandEnvironmentVariables(data.Path_ConfigFileUser);
            }
            else
            {
                this.citrixPath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData);
            }
        }

        public string ConfigFilePath
        {
            // Layout.xml goes straight into this folder, with no HIT subfolder, unlike the local
            // app data provider.
            get { return Path.Combine(this.citrixPath, "Layout.xml"); }
        }
    }
}
