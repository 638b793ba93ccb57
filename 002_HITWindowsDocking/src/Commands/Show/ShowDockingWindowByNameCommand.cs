/*
 * Shows the dock window with a given name, such as the fixed names the layout commands assign, and
 * brings it into view.
 */
using SellaVia.Common;
using System;
using Telerik.WinControls.UI.Docking;

namespace HIT.Windows.Docking.Commands.Show
{
    internal sealed class ShowDockingWindowByNameCommand : AbstractCommand<string>
    {
        private readonly RadDock m_radDock;

        public ShowDockingWindowByNameCommand(RadDock radDock)
        {
            if (radDock == null) {
                throw new ArgumentNullException("radDock");
            }

            m_radDock = radDock;
        }

        public override bool CanExecute(string parameter)
        {
            return m_radDock.GetWindow<DockWindow>(parameter) != null;
        }

        public override void Execute(string parameter)
        {
            // The lookup is not re-checked here. With an unknown name, window is null and show
            // fails, so CanExecute must pass first.
            var window = m_radDock.GetWindow<DockWindow>(parameter);

            show(window);
        }

        private void show(DockWindow window)
        {
            window.Show();
            window.EnsureVisible();

        }
    }
}
