/*
 * Runs the layout commands against a RadDock and checks which window each panel holds, how panels
 * are grouped into tab strips, and where those strips sit. Each test builds a
 * FormsLayoutController, which fills the views with plain forms, and a dock placed inside a sized
 * form. A command then builds the layout, either fresh, in the old arrangement, or by saving one
 * dock to XML and loading it into a second dock. Panels and Forms list the same nine windows in
 * the same order, so the two sequences can be compared item by item.
 */
using System.IO;
using System.Linq;
using System.Windows.Forms;
using HIT.Windows.Docking.Commands.Layout;
using HIT.Windows.Docking.Controllers;
using DockingResources = HIT.Windows.Docking.Properties.Resources;
using Telerik.WinControls.UI.Docking;
using Xunit;

namespace HIT.Tests.Docking
{
    public class LayoutCommandTests
    {
        /// <summary>Plain forms in place of the program's views; no project explorer (not FEME).</summary>
        private class FormsLayoutController : LayoutController
        {
            /// <summary>
            /// Gives every view property a new Form, so each panel receives a distinct window.
            /// ProjectExplorer stays unset.
            /// </summary>
            protected override void InitializeComponent()
            {
                InputPosition = new Form(); View2D = new Form(); View3D = new Form(); ViewFem = new Form();
                ViewPrinting = new Form(); Validation = new Form(); Results = new Form(); Positions = new Form(); Elements = new Form();
            }
        }

        /// <summary>
        /// Index i here names the panel that must hold the control at index i of Forms. If the
        /// order of one list changes without the other, every content comparison fails.
        /// </summary>
        private static readonly string[] Panels = { "VIEW2D", "VIEW3D", "VIEW FEM", "VIEW PRINTING", "VALIDATION", "RESULTS", "POSITION", "ELEMENTS", "INPUT" };

        /// <summary>The dock fills a window, as in 047's main window.</summary>
        private static RadDock DockInForm()
        {
            // Putting the dock in a 1000 x 800 form gives the strips real bounds, so the
            // Top/Bottom comparison in AssertViewsAboveLists compares actual positions.
            var dock = new RadDock { Dock = DockStyle.Fill };
            new Form { Size = new System.Drawing.Size(1000, 800) }.Controls.Add(dock);
            return dock;
        }

        private static Control[] Forms(LayoutController c)
        {
            return new Control[] { c.View2D, c.View3D, c.ViewFem, c.ViewPrinting, c.Validation, c.Results, c.Positions, c.Elements, c.InputPosition };
        }

        [Fact]
        public void CreateNewLayoutBuildsTheNamedPanelsWithTheirForms()
        {
            var controller = new FormsLayoutController();
            var dock = DockInForm();

            new CreateNewLayoutCommand(controller).Execute(dock);

            // Assert.Equal walks both sequences in order, so each named panel must hold exactly
            // the form at the same index.
            Assert.Equal(Forms(controller), Panels.Select(p => dock.GetWindow<HostWindow>(p).Content));
            Assert.Equal(DockingResources.VIEW_POSITIONS_HEADER, dock.GetWindow<DockWindow>("POSITION").Text);
            // The explorer panel exists even though this controller's ProjectExplorer is null.
            Assert.NotNull(dock.GetWindow<DockWindow>("PROJECTEXPLORER"));
        }

        /// <summary>In FEME mode the controller also holds the project explorer.</summary>
        private class ExplorerLayoutController : FormsLayoutController
        {
            /// <summary>
            /// The base call sets the nine views first; this adds the explorer as a tenth form.
            /// </summary>
            protected override void InitializeComponent()
            {
                base.InitializeComponent();
                ProjectExplorer = new Form();
            }
        }

        [Fact]
        public void OldLayoutDocksTheExplorerBesideTheInput()
        {
            var controller = new ExplorerLayoutController();
            var dock = DockInForm();

            new LoadOldLayoutCommand(controller).Execute(dock);

            var explorer = dock.GetWindow<HostWindow>("PROJECTEXPLORER");
            Assert.Same(controller.ProjectExplorer, explorer.Content);
            // Sharing INPUT's parent means the explorer sits in the same container as the input
            // panel.
            Assert.Same(dock.GetWindow<DockWindow>("INPUT").Parent, explorer.Parent);
        }

        [Fact]
        public void SavedLayoutLoadsBackWithTheFormsAndDropsTheEmptyExplorer()
        {
            var controller = new FormsLayoutController();
            var saved = DockInForm();
            new CreateNewLayoutCommand(controller).Execute(saved);
            // GetTempFileName creates an empty file, which SaveToXml then fills with the layout of
            // the saved dock.
            string file = Path.GetTempFileName();
            saved.SaveToXml(file);

            var dock = DockInForm();
            // The XML restores panels by name only. SetContentCommand puts the controller's forms
            // back into them.
            using (var stream = File.OpenRead(file))
                new LoadLayoutCommand(dock) { SetContentCommand = new SetContentCommand(controller) }.Execute(stream);
            // The using block has already closed the stream, so the file can be deleted.
            File.Delete(file);

            Assert.Equal(Forms(controller), Panels.Select(p => dock.GetWindow<HostWindow>(p).Content));
            Assert.Equal(DockingResources.VIEW_INPUT_HEADER, dock.GetWindow<DockWindow>("INPUT").Text);
            // The explorer was saved with no content, and loading leaves no window of that name.
            Assert.Null(dock.GetWindow<DockWindow>("PROJECTEXPLORER"));
        }

        /// <summary>
        /// Each panel's parent is cast to TabControl to read the page order of its strip. The lists
        /// strip must begin at or below the bottom edge of the views strip.
        /// </summary>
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
            // Checked before saving, so a failure after the reload points at the load and not at
            // the fresh layout.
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
