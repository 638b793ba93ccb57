using System.IO;
using System.Linq;
using System.Windows.Forms;
using HIT.Windows.Docking.Commands.Layout;
using HIT.Windows.Docking.Controllers;
using Telerik.WinControls.UI.Docking;
using Xunit;

namespace HIT.Tests.Docking
{
    public class Issue27Tests
    {
        /// <summary>Plain forms in place of the program's views.</summary>
        private class FormsLayoutController : LayoutController
        {
            protected override void InitializeComponent()
            {
                InputPosition = new Form(); View2D = new Form(); View3D = new Form(); ViewFem = new Form();
                ViewPrinting = new Form(); Validation = new Form(); Results = new Form(); Positions = new Form(); Elements = new Form();
            }
        }

        /// <summary>The dock fills a window, as in 047's main window.</summary>
        private static RadDock DockInForm()
        {
            var dock = new RadDock { Dock = DockStyle.Fill };
            new Form { Size = new System.Drawing.Size(1000, 800) }.Controls.Add(dock);
            return dock;
        }

        private static void AssertViewsAboveLists(RadDock dock)
        {
            var views = (TabControl)dock.GetWindow<DockWindow>("VIEW2D").Parent;
            var lists = (TabControl)dock.GetWindow<DockWindow>("VALIDATION").Parent;
            Assert.Equal(new[] { "VIEW2D", "VIEW3D", "VIEW FEM", "VIEW PRINTING" }, views.TabPages.Cast<TabPage>().Select(p => p.Name));
            Assert.Equal(new[] { "VALIDATION", "RESULTS", "POSITION", "ELEMENTS" }, lists.TabPages.Cast<TabPage>().Select(p => p.Name));
            Assert.True(lists.Top >= views.Bottom);
        }

        [Fact]
        public void NewLayoutPutsTheListsInAStripBelowTheViewsAndASavedLayoutKeepsBoth()
        {
            var controller = new FormsLayoutController();
            var saved = DockInForm();
            new CreateNewLayoutCommand(controller).Execute(saved);
            AssertViewsAboveLists(saved);

            string file = Path.GetTempFileName();
            saved.SaveToXml(file);
            var dock = DockInForm();
            using (var stream = File.OpenRead(file))
                new LoadLayoutCommand(dock) { SetContentCommand = new SetContentCommand(controller) }.Execute(stream);
            File.Delete(file);

            AssertViewsAboveLists(dock);
        }
    }
}
