/*
 * Loads a form into the host window that the dock finds under a given panel name, then sets that
 * window to hide instead of close.
 */
using System;
using System.Windows.Forms;
using SellaVia.Common;
using Telerik.WinControls.UI.Docking;

namespace HIT.Windows.Docking.Commands
{
	internal class FillHostWindowContentCommand : AbstractCommand<Form>
    {
        private readonly RadDock m_radDock;

        private readonly string m_panelName;

        public FillHostWindowContentCommand(RadDock radDock, string panelName)
        {
            if (radDock == null) throw new ArgumentNullException(nameof(radDock));

            m_radDock = radDock;

            // An empty name is rejected as well, and it also throws ArgumentNullException.
            if (string.IsNullOrEmpty(panelName)) { throw new ArgumentNullException(nameof(panelName)); }

            m_panelName = panelName;
        }

        public override bool CanExecute(Form parameter)
        {
            // True only when a form is given and the dock currently holds a host window under the
            // stored name.
            return (parameter != null) && (m_radDock.GetWindow<HostWindow>(m_panelName) != null);
        }

        public override void Execute(Form parameter)
        {
            HostWindow hostWindow = m_radDock.GetWindow<HostWindow>(m_panelName);
                
            hostWindow.LoadContent(parameter);
            // Set after loading, so closing the panel hides it rather than closing it.
            hostWindow.CloseAction = DockWindowCloseAction.Hide;
        }
    }
}
