/*
 * Menu entry contract that combines a header text, a click command and property-change
 * notification.
 */
using SellaVia.Common;
using System.ComponentModel;

namespace HIT.Windows.Docking.Controls
{
    public interface IMenuItem : INotifyPropertyChanged
    {
        string Header { get; }

        ICommand ClickCommand { get; }
    }
}
