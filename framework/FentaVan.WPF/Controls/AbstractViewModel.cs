using System.ComponentModel;

namespace FentaVan.WPF.Controls
{
    /// <summary>Base of the WPF view models: raises PropertyChanged with prepared arguments.</summary>
    public abstract class AbstractViewModel : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;

        protected void firePropertyChangedEvent(PropertyChangedEventArgs args)
        {
            PropertyChanged?.Invoke(this, args);
        }
    }
}
