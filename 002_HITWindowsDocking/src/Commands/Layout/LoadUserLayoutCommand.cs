/*
 * Lets the user choose an XML layout file and loads it into the dock. It then refills the windows
 * with the controller's controls by name and sets panel headers.
 */
using SellaVia.Common;
using HIT.Windows.Docking.Controllers;
using System;
using System.Windows.Forms;
using Telerik.WinControls.UI.Docking;

namespace HIT.Windows.Docking.Commands.Layout
{
    internal class LoadUserLayoutCommand : AbstractLayoutCommand
    {
        protected readonly AbstractCommand<RadDock> m_setContentCommand;

        public LoadUserLayoutCommand(LayoutController layoutController)
            : base(layoutController)
        {
            m_setContentCommand = new SetContentCommand(m_layoutController);
        }

        public override bool CanExecute(RadDock parameter)
        {
            // Only the dock is checked here. Whether content can be set is not checked, unlike the
            // other load commands.
            return parameter != null;
        }

        public override void Execute(RadDock parameter)
        {
            if (parameter == null) {
                throw new ArgumentNullException("parameter");
            }

            // The dialog shows only .xml files and opens in the user's personal documents folder.
            var openDialog = new OpenFileDialog
            {
                Filter = "XML (*.xml)|*.xml",
                InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal),
            };

            // Cancelling the dialog leaves the current layout untouched.
            if (openDialog.ShowDialog() == DialogResult.OK)
            {
                parameter.LoadFromXml(openDialog.FileName);

                // SetContentCommand.CanExecute is not consulted before this call.
                m_setContentCommand.Execute(parameter);

                var headerCommand = new SetDockPanelHeaderCommand();
                if (headerCommand.CanExecute(parameter))
                    headerCommand.Execute(parameter);

            }
        }
    }
}
