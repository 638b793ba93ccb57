using System;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using System.Xml.Serialization;

namespace Citrix_TerminalServer_Config
{
    /// <summary>The terminal-server settings: the per-user folder for settings and databases (may hold %VARIABLES%).</summary>
    public class cConfigData
    {
        public string Path_ConfigFileUser { get; set; }
    }

    /// <summary>Reads and writes a settings object as an XML file.</summary>
    public static class cXML_Serializer
    {
        /// <summary>The object read from the file; null when the file cannot be read or parsed.</summary>
        public static T XMLDeSerialize<T>(string fileName) where T : class
        {
            try
            {
                using (var stream = File.OpenRead(fileName))
                    return (T)new XmlSerializer(typeof(T)).Deserialize(stream);
            }
            catch (Exception)
            {
                return null;
            }
        }

        public static void XMLSerialize<T>(T data, string fileName)
        {
            using (var stream = File.Create(fileName))
                new XmlSerializer(typeof(T)).Serialize(stream, data);
        }
    }

    /// <summary>
    /// The administrator's dialog for a terminal-server start without a configuration file: it asks for the
    /// user folder and, on OK, writes Dalnono_config.cfg into the program folder.
    /// </summary>
    public class frmAdminConfigCustomDialog : Form
    {
        public const string ConfigFileName = "Dalnono_config.cfg";
        private readonly TextBox pathTextBox = new TextBox { Location = new Point(12, 36), Width = 360 };

        public frmAdminConfigCustomDialog(string programID, string genKey, bool showAll)
        {
            Text = "Terminal server configuration (" + programID + ")";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterScreen;
            ClientSize = new Size(384, 110);
            pathTextBox.Text = @"%LOCALAPPDATA%\HIT";
            var label = new Label { Text = "User folder for settings and databases:", Location = new Point(12, 12), AutoSize = true };
            var ok = new Button { Text = "OK", Location = new Point(216, 72) };
            var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(297, 72) };
            ok.Click += (s, e) =>
            {
                string folder = new FileInfo(Assembly.GetEntryAssembly().Location).DirectoryName;
                cXML_Serializer.XMLSerialize(new cConfigData { Path_ConfigFileUser = pathTextBox.Text }, Path.Combine(folder, ConfigFileName));
                DialogResult = DialogResult.OK;
            };
            Controls.AddRange(new Control[] { label, pathTextBox, ok, cancel });
            AcceptButton = ok;
            CancelButton = cancel;
        }
    }
}
