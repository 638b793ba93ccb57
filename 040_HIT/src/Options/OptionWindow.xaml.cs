using System.Windows;

namespace HIT.Options
{
    /// <summary>The options dialog; its DataContext is an <see cref="OptionWindowViewModel"/>.</summary>
    public partial class OptionWindow : Window
    {
        public OptionWindow()
        {
            InitializeComponent();
        }
    }
}
