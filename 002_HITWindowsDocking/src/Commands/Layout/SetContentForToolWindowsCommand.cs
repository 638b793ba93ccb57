/*
 * Counterpart of the host-window content command, for ToolWindows found by the same fixed names. A
 * Form control is embedded as a borderless child form that fills the window. A non-Form control
 * leaves the window exactly as loaded. A null control closes, disposes and removes the window, and
 * names with no ToolWindow are skipped.
 */
using HIT.Windows.Docking.Controllers;
using System;
using System.Windows.Forms;
using Telerik.WinControls.UI.Docking;

namespace HIT.Windows.Docking.Commands.Layout
{
    internal class SetContentForToolWindowsCommand : AbstractLayoutCommand
    {
        public SetContentForToolWindowsCommand(LayoutController layoutController)
            : base(layoutController)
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

        private void DockControl(RadDock dock, string dockPanelName, Control control)
        {
            var window = dock.GetWindow<ToolWindow>(dockPanelName);

            if (window != null)
            {
                if (control != null)
                {
                    // A control that is not a Form falls through with no change, not even to
                    // CloseAction.
                    if (typeof(Form).IsAssignableFrom(control.GetType()))
                    {
                        var formControl = ((Form)(control));
                        // A Form must have TopLevel set to false before it can be added to another
                        // control's Controls collection, or WinForms throws.
                        formControl.TopLevel = false;
                        // Fill with no border makes the form occupy the whole window like plain
                        // content.
                        formControl.Dock = DockStyle.Fill;
                        formControl.FormBorderStyle = FormBorderStyle.None;
                        window.Controls.Add(formControl);
                        // An added child form stays invisible until it is shown.
                        formControl.Show();

                        window.CloseAction = DockWindowCloseAction.Hide;
                        
                    }
                }
                else
                {
                    // CloseAndDispose comes first so that Close disposes the window instead of
                    // hiding it.
                    window.CloseAction = DockWindowCloseAction.CloseAndDispose;
                    window.Close();
                    dock.RemoveWindow(window);
                }
            }
        }
    }
}
