// Stand-in for Telerik UI for WinForms, docking (Telerik.WinControls.UI.Docking: RadDock and its
// dock windows). A plain working dock: windows sit as tabs in strips docked to the sides or filling
// the middle; the layout is saved to and loaded from XML (names, kinds, positions and captions).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Linq;

namespace Telerik.WinControls.UI.Docking
{
    public enum DockType { ToolWindow, Document }

    public enum DockPosition { Left, Top, Right, Bottom, Fill }

    public enum DockState { Docked, TabbedDocument, Hidden }

    public enum DockWindowCloseAction { Close, CloseAndDispose, Hide }

    /// <summary>A panel of the dock, shown as one tab of a strip.</summary>
    public class DockWindow : TabPage
    {
        internal RadDock Owner;
        internal DockPosition Position = DockPosition.Fill;

        public DockWindowCloseAction CloseAction { get; set; } = DockWindowCloseAction.CloseAndDispose;

        public System.Drawing.Image Image { get; set; }

        public virtual DockType DockType { get; internal set; } = DockType.ToolWindow;

        public DockState DockState
        {
            get { return Parent == null ? DockState.Hidden : DockType == DockType.Document ? DockState.TabbedDocument : DockState.Docked; }
        }

        public new void Show()
        {
            if (Owner != null && Parent == null) Owner.Strip(Position).TabPages.Add(this);
            base.Show();
        }

        public void EnsureVisible()
        {
            var strip = Parent as TabControl;
            if (strip != null) { strip.SelectedTab = this; strip.Visible = true; }
        }

        /// <summary>Hide keeps the window (and its content) in the dock; otherwise it leaves the dock.</summary>
        public void Close()
        {
            var strip = Parent as TabControl;
            if (strip != null) strip.TabPages.Remove(this);
            if (CloseAction == DockWindowCloseAction.Hide) return;
            if (Owner != null) Owner.RemoveWindow(this);
            if (CloseAction == DockWindowCloseAction.CloseAndDispose) Dispose();
        }
    }

    /// <summary>A dock window that hosts one control as its content.</summary>
    public class HostWindow : DockWindow
    {
        public HostWindow() { }

        public HostWindow(Control content, DockType dockType)
        {
            DockType = dockType;
            LoadContent(content);
        }

        public Control Content { get; private set; }

        public void LoadContent(Control content)
        {
            var form = content as Form;
            if (form != null) { form.TopLevel = false; form.FormBorderStyle = FormBorderStyle.None; }
            content.Dock = DockStyle.Fill;
            Controls.Clear();
            Controls.Add(content);
            Content = content;
            content.Show();
        }
    }

    public class ToolWindow : DockWindow
    {
    }

    /// <summary>A strip of tabbed dock windows.</summary>
    public class DockTabStrip : TabControl
    {
        internal RadDock Owner;
        internal DockPosition Position;

        /// <summary>Docks for the strip's dock; a window docked to Fill through it becomes a tab of this strip.</summary>
        public DockTabStrip DockManager { get { return this; } }

        public void DockWindow(DockWindow window, DockPosition position)
        {
            Owner.DockWindow(window, position == DockPosition.Fill ? Position : position);
        }
    }

    /// <summary>Documents sit in the dock's strips here, so the container takes no room (nor covers the strips).</summary>
    public class DocumentContainer : Panel
    {
        public DocumentContainer() { Visible = false; }
    }

    public class RadDock : Panel
    {
        private readonly List<DockWindow> m_windows = new List<DockWindow>();
        private readonly Dictionary<DockPosition, DockTabStrip> m_strips = new Dictionary<DockPosition, DockTabStrip>();
        private int m_documentStrips;

        /// <summary>Every window of the dock, hidden ones included.</summary>
        public IEnumerable<DockWindow> DockWindows { get { return m_windows.ToArray(); } }

        internal DockTabStrip Strip(DockPosition position)
        {
            DockTabStrip strip;
            if (!m_strips.TryGetValue(position, out strip))
            {
                strip = new DockTabStrip { Owner = this, Position = position };
                switch (position)
                {
                    case DockPosition.Left: strip.Dock = DockStyle.Left; strip.Width = 250; break;
                    case DockPosition.Right: strip.Dock = DockStyle.Right; strip.Width = 250; break;
                    case DockPosition.Top: strip.Dock = DockStyle.Top; strip.Height = 200; break;
                    case DockPosition.Bottom: strip.Dock = DockStyle.Bottom; strip.Height = 200; break;
                    default: strip.Dock = DockStyle.Fill; break;
                }
                m_strips[position] = strip;
                Controls.Add(strip);
                if (position == DockPosition.Fill) strip.BringToFront(); else strip.SendToBack();
            }
            return strip;
        }

        /// <summary>The first document strip asked for fills the middle, the next one is docked below it.</summary>
        public DockTabStrip CreateDefaultTabStrip(DockType dockType)
        {
            if (dockType != DockType.Document) return Strip(DockPosition.Left);
            return Strip(m_documentStrips++ == 0 ? DockPosition.Fill : DockPosition.Bottom);
        }

        public void DockWindow(DockWindow window, DockPosition position)
        {
            if (!m_windows.Contains(window)) m_windows.Add(window);
            window.Owner = this;
            window.Position = position;
            Strip(position).TabPages.Add(window);
        }

        public T GetWindow<T>(string name) where T : DockWindow
        {
            return m_windows.OfType<T>().FirstOrDefault(w => w.Name == name);
        }

        public IEnumerable<T> GetWindows<T>() where T : DockWindow
        {
            return m_windows.OfType<T>().ToList();
        }

        public void RemoveWindow(DockWindow window)
        {
            m_windows.Remove(window);
            var strip = window.Parent as TabControl;
            if (strip != null) strip.TabPages.Remove(window);
            window.Owner = null;
        }

        public void RemoveAllWindows()
        {
            foreach (var window in m_windows.ToArray()) RemoveWindow(window);
            m_documentStrips = 0;
        }

        public void SaveToXml(string fileName)
        {
            new XElement("RadDock", m_windows.Select(w => new XElement("DockWindow",
                new XAttribute("Kind", w is HostWindow ? "Host" : "Tool"),
                new XAttribute("Name", w.Name ?? ""),
                new XAttribute("Text", w.Text ?? ""),
                new XAttribute("DockType", w.DockType),
                new XAttribute("Position", w.Position),
                new XAttribute("Hidden", w.Parent == null)))).Save(fileName);
        }

        public void LoadFromXml(string fileName)
        {
            using (var stream = File.OpenRead(fileName)) LoadFromXml(stream);
        }

        /// <summary>Replaces all windows by the empty windows the layout names; content is filled in afterwards.</summary>
        public void LoadFromXml(Stream stream)
        {
            var layout = XElement.Load(stream);
            RemoveAllWindows();
            foreach (var e in layout.Elements("DockWindow"))
            {
                DockWindow window = (string)e.Attribute("Kind") == "Tool" ? (DockWindow)new ToolWindow() : new HostWindow();
                window.Name = (string)e.Attribute("Name");
                window.Text = (string)e.Attribute("Text");
                window.DockType = (DockType)Enum.Parse(typeof(DockType), (string)e.Attribute("DockType"));
                DockWindow(window, (DockPosition)Enum.Parse(typeof(DockPosition), (string)e.Attribute("Position")));
                if ((bool?)e.Attribute("Hidden") == true) Strip(window.Position).TabPages.Remove(window);
            }
        }
    }
}
