/*
 * Code-behind for the HT element view control; it only loads its XAML layout.
 */
using System.Windows.Controls;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Views
{
    /// <summary>
    /// Interaction logic for HitHtElementViewControl.xaml
    /// </summary>
    public partial class HitHtElementViewControl : UserControl
    {
        public HitHtElementViewControl()
        {
            InitializeComponent();
        }
    }
}
