using System.ComponentModel;
using SellaVia.Common;

namespace HIT.Windows.Docking.Controls
{
    /// <summary>
    /// A fixed menu entry: caption and command do not change after creation.
    /// </summary>
    internal sealed class MenuItem : IMenuItem
    {
        public MenuItem(string header, ICommand clickCommand)
        {
            Header = header;
            ClickCommand = clickCommand;
        }

        public event PropertyChangedEventHandler PropertyChanged { add { } remove { } }

        public string Header { get; }

        public ICommand ClickCommand { get; }
    }
}
