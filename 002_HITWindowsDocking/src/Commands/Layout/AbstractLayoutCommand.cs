/*
 * Base for layout commands on a RadDock: it requires a LayoutController and keeps it for
 * subclasses, which take the controls to dock from it.
 */
using SellaVia.Common;
using HIT.Windows.Docking.Controllers;
using System;
using Telerik.WinControls.UI.Docking;

namespace HIT.Windows.Docking.Commands.Layout
{
    internal abstract class AbstractLayoutCommand : AbstractCommand<RadDock>
    {
        protected readonly LayoutController m_layoutController;

        public AbstractLayoutCommand(LayoutController layoutController)
        {
            // A null controller is rejected here, so subclasses can use m_layoutController without
            // checks.
            if (layoutController == null) {
                throw new ArgumentNullException("layoutController");
            }

            m_layoutController = layoutController;
        }
    }
}
