using System.ComponentModel;

namespace FentaVan.Windows.ViewModels
{
    /// <summary>Base of the view models behind controls: raises PropertyChanged with prepared arguments.</summary>
    public abstract class AbstractControlViewModel : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;

        protected void firePropertyChangedEvent(PropertyChangedEventArgs args)
        {
            PropertyChanged?.Invoke(this, args);
        }
    }
}
