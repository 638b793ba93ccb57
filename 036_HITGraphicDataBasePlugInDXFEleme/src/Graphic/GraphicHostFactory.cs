/*
 * Wraps a Windows Forms view form in a WPF WindowsFormsHost. The form is docked into a new Panel
 * and shown, and the panel becomes the host's child. The two convenience overloads build the view
 * form, optionally around an existing picture, and give it a Print_PHYSICAL printer before
 * hosting.
 */
using System.Windows;
using System.Windows.Forms;
using System.Windows.Forms.Integration;
using FentaVan.Extensions;
using SellaVia;
using SellaVia.ViewGraphic;
using HorizontalAlignment = System.Windows.HorizontalAlignment;
using VerticalAlignment = System.Windows.VerticalAlignment;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Graphic
{
    static class GraphicHostFactory
    {
        public static WindowsFormsHost CreateNewHost()
        {
            return CreateNewHost(new frmView {Printer = new Print_PHYSICAL()});
        }

        public static WindowsFormsHost CreateNewHost(vp_Picture picture)
        {
            return CreateNewHost(new frmView(picture) {Printer = new Print_PHYSICAL()});
        }

        public static WindowsFormsHost CreateNewHost(Form form)
        {
            var panel = new Panel();

            form.ThrowIfNull("form").DockWinInControl(panel); //將Form塞到Panel中
            form.Show();
            return CreateHost(panel);
        }

        private static WindowsFormsHost CreateHost(Control child)
        {
            // Stretch alignment lets the host fill whatever WPF layout slot holds it.
            return new WindowsFormsHost
            {
                HorizontalAlignment = HorizontalAlignment.Stretch,
                VerticalAlignment = VerticalAlignment.Stretch,
                Child = child,
            };
        }
    }
}
