/*
 * A composite command that fills a loaded layout with live controls. It runs the host-window
 * content command, then the tool-window content command, then sets panel headers.
 */
using HIT.Windows.Docking.Controllers;
using System.Linq;
using Telerik.WinControls.UI.Docking;

namespace HIT.Windows.Docking.Commands.Layout
{
    internal sealed class SetContentCommand : AbstractLayoutCommand
    {
        private readonly AbstractLayoutCommand[] m_setContentCommands;

        public SetContentCommand(LayoutController layoutController) : base(layoutController)
        {
            m_setContentCommands = new AbstractLayoutCommand[]
            {
                new SetContentForHostWindowsCommand(layoutController),
                new SetContentForToolWindowsCommand(layoutController)
            };
        }

        public override bool CanExecute(RadDock parameter)
        {
            // The command is executable only when both inner commands accept the dock.
            return m_setContentCommands.All(cmd => cmd.CanExecute(parameter));
        }

        public override void Execute(RadDock parameter)
        {
            // The array order makes host windows fill before tool windows. Each inner command also
            // sets headers, so one run sets them three times.
            m_setContentCommands.ToList().ForEach(cmd => { cmd.Execute(parameter); });

            var headerCommand = new SetDockPanelHeaderCommand();
            if (headerCommand.CanExecute(parameter))
                headerCommand.Execute(parameter);
        }
    }
}
