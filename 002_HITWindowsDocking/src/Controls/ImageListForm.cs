using System.Windows.Forms;

namespace HIT.Windows.Controls
{
    /// <summary>
    /// Holds the image lists of the project explorer's tree and tool bar; it is never shown.
    /// </summary>
    internal class ImageListForm : Form
    {
        public ImageList ProjectTreeViewImageList { get; } = new ImageList();

        public ImageList ProjectToolBarImageList { get; } = new ImageList();
    }
}
