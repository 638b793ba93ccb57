/*
 * Code-behind for the HIT element view, which hands itself to its view model once loaded.
 */
using System.Windows;
using System.Windows.Controls;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Views
{
    /// <summary>
    /// Interaction logic for Hit2ElementViewControl.xaml
    /// </summary>
    public partial class Hit2ElementViewControl : UserControl
    {
        public Hit2ElementViewControl()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Registers this control with the Hit2ElementViewModel in DataContext, which forwards it
        /// to its Dxf view model.
        /// </summary>
        private void Hit2ElementViewControl_Loaded(object sender, RoutedEventArgs e)
        {
            var viewModel = this.DataContext as Hit2ElementViewModel;
            viewModel.Hit2ElementViewControl = this;
        }
    }
}
