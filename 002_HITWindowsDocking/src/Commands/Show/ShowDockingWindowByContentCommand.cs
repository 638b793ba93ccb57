/*
 * Brings into view every dock window that holds a given control. These are the HostWindows whose
 * Content equals the control and the ToolWindows whose direct Controls contain it, which is how
 * SetContentForToolWindowsCommand embeds forms.
 */
using SellaVia.Common;
using System;
using System.Linq;
using System.Windows.Forms;
using Telerik.WinControls.UI.Docking;

namespace HIT.Windows.Docking.Commands.Show
{
    internal sealed class ShowDockingWindowByContentCommand : AbstractCommand<Control>
    {
        private readonly RadDock m_radDock;

        public ShowDockingWindowByContentCommand(RadDock radDock)
        {
            if (radDock == null) {
                throw new ArgumentNullException("radDock");
            }

            m_radDock = radDock;
        }

        public override bool CanExecute(Control parameter)
        {
            // Union drops a window matched by both queries. A null control matches HostWindows
            // whose Content is null.
            var windows = m_radDock.GetWindows<HostWindow>()
                .Where(w => Equals(w.Content, parameter)).Union<DockWindow>(
                    m_radDock.GetWindows<ToolWindow>()
                        .Where(w => w.Controls.Contains(parameter)));

            return windows != null && windows.Count() > 0;
        }

        public override void Execute(Control parameter)
        {
            // This repeats the CanExecute query, so both methods match exactly the same windows.
            m_radDock.GetWindows<HostWindow>()
                .Where(w => Equals(w.Content, parameter)).Union<DockWindow>(
                    m_radDock.GetWindows<ToolWindow>()
                        .Where(w => w.Controls.Contains(parameter)))
                .ToList().ForEach(show);
        }

        private void show(DockWindow window)
        {
            // Show reopens a window hidden by a Hide close action, and EnsureVisible then brings
            // it into view.
            window.Show();
            window.EnsureVisible();

        }
    }
}
