/*
 * Fills a loaded layout's HostWindows, found by the fixed names CreateNewLayoutCommand assigns,
 * with the matching controller controls. A name with no HostWindow is skipped. A HostWindow whose
 * control is null is closed, disposed and removed, so views the controller lacks drop out of the
 * layout.
 */
using HIT.Windows.Docking.Controllers;
using System;
using System.Windows.Forms;
using Telerik.WinControls.UI.Docking;

namespace HIT.Windows.Docking.Commands.Layout
{
    internal sealed class SetContentForHostWindowsCommand : AbstractLayoutCommand
    {
        public SetContentForHostWindowsCommand(LayoutController layoutController) : base( layoutController)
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

            // SetContentForToolWindowsCommand tries the same ten names. This command only acts on
            // windows found as HostWindow.
            DockControl(parameter, "INPUT", m_layoutController.InputPosition);
            DockControl(parameter, "PROJECTEXPLORER", m_layoutController.ProjectExplorer);
            DockControl(parameter, "VIEW2D", m_layoutController.View2D);
            DockControl(parameter, "VIEW FEM", m_layoutController.ViewFem);
            DockControl(parameter, "VIEW3D", m_layoutController.View3D);
            DockControl(parameter, "VIEW PRINTING", m_layoutController.ViewPrinting);
            DockControl(parameter, "VALIDATION", m_layoutController.Validation);
            DockControl(parameter, "RESULTS", m_layoutController.Results);
            DockControl(parameter, "POSITION", m_layoutController.Positions);
            DockControl(parameter, "ELEMENTS", m_layoutController.Elements);

            var headerCommand = new SetDockPanelHeaderCommand();
            if (headerCommand.CanExecute(parameter))
                headerCommand.Execute(parameter);
        }

        /// <summary>
        /// Example: if ViewFem is null, the window named VIEW FEM is switched to CloseAndDispose,
        /// closed, and then removed from the dock.
        /// </summary>
        private void DockControl(RadDock dock, string dockPanelName, Control control)
        {
            var window = dock.GetWindow<HostWindow>(dockPanelName);

            if (window != null)
            {
                if (control != null)
                {
                    // Hide makes a later close only hide the window, which keeps the loaded
                    // control.
                    window.LoadContent(control);
                    window.CloseAction = DockWindowCloseAction.Hide;
                }
                else
                {
                    // CloseAndDispose must be set before Close, so that closing disposes the empty
                    // window rather than hiding it.
                    window.CloseAction = DockWindowCloseAction.CloseAndDispose;
                    window.Close();
                    dock.RemoveWindow(window);
                }
            }
        }
    }
}
