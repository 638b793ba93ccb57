/*
 * Embeds a form in the tool window that the dock finds under a given panel name. The form is
 * turned into a borderless child that fills the window, and the window is set to hide on close.
 */
using System;
using System.Windows.Forms;
using SellaVia.Common;
using Telerik.WinControls.UI.Docking;

namespace HIT.Windows.Docking.Commands
{
	internal class FillToolWindowContentCommand : AbstractCommand<Form>
    {
        private readonly RadDock m_radDock;

        private readonly string m_panelName;

        public FillToolWindowContentCommand(RadDock radDock, string panelName)
        {
            if (radDock == null) throw new ArgumentNullException(nameof(radDock));

            m_radDock = radDock;

            if (string.IsNullOrEmpty(panelName)) throw new ArgumentNullException(nameof(panelName));

            m_panelName = panelName;
        }

        public override bool CanExecute(Form parameter)
        {
            return (parameter != null) && (m_radDock.GetWindow<ToolWindow>(m_panelName) != null);
        }

        public override void Execute(Form parameter)
        {
            ToolWindow toolWindow = m_radDock.GetWindow<ToolWindow>(m_panelName);
                
            // A form must stop being top-level before it can be added to another control's
            // Controls collection.
            parameter.TopLevel = false;
            parameter.Dock = DockStyle.Fill;
            parameter.FormBorderStyle = FormBorderStyle.None;
            // Removes any earlier content, so the panel holds only this form afterwards.
            toolWindow.Controls.Clear();
            toolWindow.Controls.Add(parameter);
            parameter.Show();
            toolWindow.CloseAction = DockWindowCloseAction.Hide;
        }
    }
}
