/*
 * Defines an otherwise empty dialog form that centres itself over the owner window that shows it.
 */
using System.Windows.Forms;

namespace HIT.Windows.Host.Dialogs
{
    /// <summary>The hints window frmMain.ShowHints opens.</summary>
    public class Hints : Form
    {
        public Hints()
        {
            StartPosition = FormStartPosition.CenterParent;
        }
    }
}
