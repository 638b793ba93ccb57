using System.Windows;

namespace HIT.Windows
{
    /// <summary>
    /// The PartCommunity wizard window: shows the current page of its <see cref="ViewModels.WizardViewModel"/>
    /// with the Back, Next, Finish and Cancel buttons.
    /// </summary>
    public partial class Wizard : Window
    {
        public Wizard()
        {
            InitializeComponent();
        }
    }
}
