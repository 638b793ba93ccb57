/*
 * Sets the captions of a fixed list of dock windows in a RadDock to resource strings, looking up
 * each window by its name. Names that match no window are skipped, so a layout lacking some panels
 * still gets the rest of its captions.
 */
using System;
using SellaVia.Common;
using HIT.Windows.Docking.Properties;
using Telerik.WinControls.UI.Docking;

namespace HIT.Windows.Docking.Commands
{
	internal class SetDockPanelHeaderCommand : AbstractCommand<RadDock>
    {
        public override bool CanExecute(RadDock parameter)
        {
            return parameter != null;
        }

        public override void Execute(RadDock parameter)
        {
            if (parameter == null) { throw new ArgumentNullException(nameof(parameter)); }

            // These names must match the window names in the loaded layout. A mismatch leaves that
            // caption unchanged and raises no error.
            setHeader(parameter, "VIEW2D", Resources.VIEW_2D_HEADER);
            setHeader(parameter, "VIEW FEM", Resources.VIEW_FEM_HEADER);
            setHeader(parameter, "VIEW3D", Resources.VIEW_3D_HEADER);
            setHeader(parameter, "VIEW PRINTING", Resources.VIEW_PRINTING_HEADER);

            setHeader(parameter, "VALIDATION", Resources.VIEW_VALIDATION_HEADER);
            setHeader(parameter, "RESULTS", Resources.VIEW_RESULTS_HEADER);
            setHeader(parameter, "POSITION", Resources.VIEW_POSITIONS_HEADER);
            setHeader(parameter, "ELEMENTS", Resources.VIEW_ELEMENTS_HEADER);
            setHeader(parameter, "INPUT", Resources.VIEW_INPUT_HEADER);

            setHeader(parameter, "PROJECTEXPLORER", Resources.VIEW_PROJECTEXPLORER_HEADER);
        }

        private void setHeader(RadDock dock, string controlName, string header)
        {
            if (dock == null) { throw new ArgumentNullException(nameof(dock)); }

            // Looking up by DockWindow finds host and tool windows alike, because both derive from
            // DockWindow.
            DockWindow dockWindow = dock.GetWindow<DockWindow>(controlName);
            if (dockWindow != null) {
                dockWindow.Text = header;
            }
        }
    }
}
