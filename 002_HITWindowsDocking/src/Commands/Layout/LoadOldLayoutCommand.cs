/*
 * Loads the layout from the embedded resource HIT.Windows.Docking.Config.Old.Layout.xml in this
 * assembly. It then refills the windows with the controller's controls by name and sets panel
 * headers.
 */
using SellaVia.Common;
using HIT.Windows.Docking.Controllers;
using System;
using System.IO;
using Telerik.WinControls.UI.Docking;

namespace HIT.Windows.Docking.Commands.Layout
{
    internal class LoadOldLayoutCommand : AbstractLayoutCommand
    {
        protected readonly AbstractCommand<RadDock> m_setContentCommand;

        public LoadOldLayoutCommand(LayoutController layoutController)
            : base(layoutController)
        {
            m_setContentCommand = new SetContentCommand(m_layoutController);
        }

        public override bool CanExecute(RadDock parameter)
        {
            // The command is executable only when the dock is non-null, the resource exists in the
            // runtime type's assembly and content can be set.
            return parameter != null && GetType().Assembly.GetManifestResourceStream("HIT.Windows.Docking.Config.Old.Layout.xml") != null &&
                m_setContentCommand.CanExecute(parameter);
        }

        public override void Execute(RadDock parameter)
        {
            if (parameter == null) {
                throw new ArgumentNullException("parameter");
            }

            // The resource name here must match the one probed in CanExecute. The stream is
            // disposed right after RadDock reads it.
            using (Stream stream = GetType().Assembly.GetManifestResourceStream("HIT.Windows.Docking.Config.Old.Layout.xml")) {
                parameter.LoadFromXml(stream);
            }

            m_setContentCommand.Execute(parameter);

            var headerCommand = new SetDockPanelHeaderCommand();
            if (headerCommand.CanExecute(parameter))
                headerCommand.Execute(parameter);

        }
    }
}
