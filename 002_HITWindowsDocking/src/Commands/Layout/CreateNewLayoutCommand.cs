/*
 * Builds a new layout from scratch. It clears the dock and creates two document tab strips. It
 * docks four view controls from the layout controller through each strip, then adds two tool
 * windows on the left. Each window gets a fixed Name key. SetContentForHostWindowsCommand and
 * SetContentForToolWindowsCommand look windows up by these same keys, so the strings must stay in
 * step. Two helper commands then run in turn, each only if its own CanExecute accepts the dock.
 */
using HIT.Windows.Docking.Controllers;
using System;
using System.Windows.Forms;
using Telerik.WinControls.UI.Docking;

namespace HIT.Windows.Docking.Commands.Layout
{
    internal class CreateNewLayoutCommand : AbstractLayoutCommand
    {
        public CreateNewLayoutCommand(LayoutController layoutController)
            : base(layoutController)
        {
        }

        public override bool CanExecute(RadDock parameter)
        {
            // The command is always executable, but Execute still rejects a null dock.
            return true;
        }

        public override void Execute(RadDock parameter)
        {
            if (parameter == null) {
                throw new ArgumentNullException("parameter");
            }

            // Existing windows are removed first, so a second run does not add another set of
            // windows with the same names.
            parameter.RemoveAllWindows();

            // The first strip receives VIEW2D, VIEW3D, VIEW FEM and VIEW PRINTING. The second
            // receives VALIDATION, RESULTS, POSITION and ELEMENTS, each docked with Fill through
            // the strip's DockManager.
            var topTabStrip = parameter.CreateDefaultTabStrip(DockType.Document);
            var bottomTabStrip = parameter.CreateDefaultTabStrip(DockType.Document);

            topTabStrip.DockManager.DockWindow(CreateDocumentHost(m_layoutController.View2D, Properties.Resources.VIEW_2D_HEADER, "VIEW2D"), DockPosition.Fill);
            topTabStrip.DockManager.DockWindow(CreateDocumentHost(m_layoutController.View3D, Properties.Resources.VIEW_3D_HEADER, "VIEW3D"), DockPosition.Fill);
            topTabStrip.DockManager.DockWindow(CreateDocumentHost(m_layoutController.ViewFem, Properties.Resources.VIEW_FEM_HEADER, "VIEW FEM"), DockPosition.Fill);
            topTabStrip.DockManager.DockWindow(CreateDocumentHost(m_layoutController.ViewPrinting, Properties.Resources.VIEW_PRINTING_HEADER, "VIEW PRINTING"), DockPosition.Fill);

            bottomTabStrip.DockManager.DockWindow(CreateDocumentHost(m_layoutController.Validation, Properties.Resources.VIEW_VALIDATION_HEADER, "VALIDATION"), DockPosition.Fill);
            bottomTabStrip.DockManager.DockWindow(CreateDocumentHost(m_layoutController.Results, Properties.Resources.VIEW_RESULTS_HEADER, "RESULTS"), DockPosition.Fill);
            bottomTabStrip.DockManager.DockWindow(CreateDocumentHost(m_layoutController.Positions, Properties.Resources.VIEW_POSITIONS_HEADER, "POSITION"), DockPosition.Fill);
            bottomTabStrip.DockManager.DockWindow(CreateDocumentHost(m_layoutController.Elements, Properties.Resources.VIEW_ELEMENTS_HEADER, "ELEMENTS"), DockPosition.Fill);

            // The input and project-explorer controls become tool windows docked on the left of
            // the whole dock, not in a document strip.
            parameter.DockWindow(CreateToolHost(m_layoutController.InputPosition, Properties.Resources.VIEW_INPUT_HEADER, "INPUT"), DockPosition.Left);
            parameter.DockWindow(CreateToolHost(m_layoutController.ProjectExplorer, Properties.Resources.VIEW_PROJECTEXPLORER_HEADER, "PROJECTEXPLORER"), DockPosition.Left);

            // The close action is set after all windows are docked, so it covers all ten windows
            // created above.
            var closeActionCommand = new SetCloseActionHideCommand();

            if (closeActionCommand.CanExecute(parameter))
                closeActionCommand.Execute(parameter);

            var headerCommand = new SetDockPanelHeaderCommand();

            if (headerCommand.CanExecute(parameter))
                headerCommand.Execute(parameter);
        }

        /// <summary>
        /// A null control still yields an empty HostWindow with the same name and header, so later
        /// lookups by name still find it. With Hide as the close action, closing the window hides
        /// it rather than disposing the control.
        /// </summary>
        protected DockWindow CreateDocumentHost(Control control, string header, string name)
        {
            var window = control == null ?
                new HostWindow() :
                new HostWindow(control, DockType.Document);

            window.Name = name;
            window.Text = header;
            window.CloseAction = DockWindowCloseAction.Hide;

            return window;
        }

        /// <summary>
        /// This matches CreateDocumentHost, except that the HostWindow is created with
        /// DockType.ToolWindow.
        /// </summary>
        protected DockWindow CreateToolHost(Control control, string header, string name)
        {
            var window = control == null ?
                new HostWindow() :
                new HostWindow(control, DockType.ToolWindow);

            window.Name = name;
            window.Text = header;
            window.CloseAction = DockWindowCloseAction.Hide;

            return window;
        }
    }
}
