/*
 * Asks the user for a target .xml file and writes the dock's current layout there. Cancelling the
 * dialog writes nothing.
 */
using SellaVia.Common;
using System;
using System.Windows.Forms;
using Telerik.WinControls.UI.Docking;

namespace HIT.Windows.Docking.Commands.Layout
{
    internal class SaveUserLayoutCommand : AbstractCommand<RadDock>
    {
        public SaveUserLayoutCommand()
        {

        }

        public override bool CanExecute(RadDock parameter)
        {
            return parameter != null;
        }

        public override void Execute(RadDock parameter)
        {
            if (parameter == null) {
                throw new ArgumentNullException("parameter");
            }

            var saveDialog = new SaveFileDialog
            {
                Filter = "XML (*.xml)|*.xml",
                InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal),
            };

            if (saveDialog.ShowDialog() == DialogResult.OK)
            {
                // The file is in the RadDock XML form that LoadUserLayoutCommand reads back with
                // LoadFromXml.
                parameter.SaveToXml(saveDialog.FileName);
            }
        }
    }
}
