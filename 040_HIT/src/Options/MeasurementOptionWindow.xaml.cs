using System.Windows;

namespace HIT.Options
{
    /// <summary>The units dialog; its DataContext is a <see cref="MeasurementOptionViewModel"/>.</summary>
    public partial class MeasurementOptionWindow : Window
    {
        public MeasurementOptionWindow()
        {
            InitializeComponent();
        }
    }
}
