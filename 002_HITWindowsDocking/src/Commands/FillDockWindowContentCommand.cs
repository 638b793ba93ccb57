/*
 * Fills a named docking panel with a form by trying a host-window command and a tool-window
 * command for the same panel name. Either command, both, or neither may apply, depending on which
 * window type the dock returns for that name.
 */
using System.Linq;
using System.Windows.Forms;
using SellaVia.Common;
using Telerik.WinControls.UI.Docking;

namespace HIT.Windows.Docking.Commands
{
	internal class FillDockWindowContentCommand : AbstractCommand<Form>
	{
		private readonly AbstractCommand<Form>[] m_fillContentCommands;

		public FillDockWindowContentCommand(RadDock radDock, string panelName) 
		{
            m_fillContentCommands = new AbstractCommand<Form>[] {
                new FillHostWindowContentCommand(radDock, panelName), new FillToolWindowContentCommand(radDock, panelName)
            };
		}

		public override bool CanExecute(Form parameter)
		{
			return m_fillContentCommands.Any(cmd => cmd.CanExecute(parameter));
		}

		public override void Execute(Form parameter)
		{
			// Each command's CanExecute is checked again here, so running this on a panel of
			// neither type does nothing.
			m_fillContentCommands.Where(cmd => cmd.CanExecute(parameter))
									.ToList()
									.ForEach(cmd =>
									{
										cmd.Execute(parameter);
									});
		}
	}
}
