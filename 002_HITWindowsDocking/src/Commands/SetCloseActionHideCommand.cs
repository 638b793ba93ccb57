/*
 * Sets every dock window in a RadDock to hide, rather than close, when it is closed.
 */
using System;
using System.Linq;
using SellaVia.Common;
using Telerik.WinControls.UI.Docking;

namespace HIT.Windows.Docking.Commands
{
	internal class SetCloseActionHideCommand : AbstractCommand<RadDock>
    {
        public override bool CanExecute(RadDock parameter)
        {
            return parameter != null;
        }

        public override void Execute(RadDock parameter)
        {
            if (parameter == null) { throw new ArgumentNullException(nameof(parameter)); }

            // The windows are copied into a list first; a dock with no windows leaves nothing to
            // change.
            parameter.DockWindows.ToList().ForEach((w) => w.CloseAction = DockWindowCloseAction.Hide);
        }
    }
}
