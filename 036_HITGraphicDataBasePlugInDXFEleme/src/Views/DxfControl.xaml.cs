/*
 * Code-behind for a WPF user control that only loads its XAML layout.
 */
using System.Windows.Controls;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Views
{
    public partial class DxfControl : UserControl
    {
        public DxfControl()
        {
            InitializeComponent();
        }
    }
}
