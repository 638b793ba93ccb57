using System.Windows;

namespace HIT.Windows.Templates
{
    /// <summary>
    /// The looks of the wizard pages (tree and summary) and of its buttons.
    /// </summary>
    public partial class WizardTemplates : ResourceDictionary
    {
        public WizardTemplates()
        {
            InitializeComponent();
        }
    }
}
