using System.Windows.Controls;

namespace HIT.Windows.Controls {
    /// <summary>
    /// Interaction logic for SummaryView.xaml
    /// </summary>
    public partial class SummaryView : UserControl
    {
        public SummaryView() {
            InitializeComponent();
        }
    }
}
