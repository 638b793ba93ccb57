/*
 * Code-behind for a WPF user control whose constructor only loads the content defined in its XAML.
 */
using System.Windows;
using System.Windows.Controls;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Views
{
    /// <summary>
    /// HitScElementViewControl.xaml 的交互逻辑
    /// </summary>
    public partial class HitScElementViewControl : UserControl
    {
        public HitScElementViewControl()
        {
            InitializeComponent();
        }
    }
}
