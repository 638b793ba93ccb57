// Stand-in for the maker's update dialog (SellaVia.Update.WpfDialog): no update server can be
// reached, so the check finds no update.
using System;
using System.Windows.Forms;

namespace SellaVia.Update.WpfDialog
{
    /// <summary>The update dialog: tells the user that no update is available for the running version.</summary>
    public class UpdateWindow
    {
        public bool? ShowDialog(Version version)
        {
            MessageBox.Show("No update is available for version " + version + ".", "Update", MessageBoxButtons.OK, MessageBoxIcon.Information);
            return false;
        }
    }

    /// <summary>The silent check at start-up: it finds no update, so it shows nothing.</summary>
    public class BackgroundUpdateCheck
    {
        public void Start()
        {
        }
    }
}
