// Stand-in for Telerik UI for WinForms, ribbon and elements (Telerik.WinControls, .UI, .Themes,
// .Localization): RadRibbonForm, RadRibbonBar (shown as tabs of button groups), its button, toggle,
// drop-down and menu elements, status strip, backstage view, themes and localization providers.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace Telerik.WinControls.Enumerations
{
    public enum ToggleState { Off, On, Indeterminate }
}

namespace Telerik.WinControls
{
    public enum ElementVisibility { Visible, Hidden, Collapsed }

    public static class ThemeResolutionService
    {
        /// <summary>
        /// Only stored here: setting it restyles nothing, whereas in Telerik it applies the named
        /// theme to every themed control of the application.
        /// </summary>
        public static string ApplicationThemeName { get; set; } = "ControlDefault";
    }

    /// <summary>An element of a ribbon, menu or strip; its WinForms control is made when shown.</summary>
    public class RadElement : Component
    {
        private string text = "";
        private ElementVisibility visibility;
        private bool enabled = true;
        internal Control View;

        public string Name { get; set; } = "";
        public object Tag { get; set; }
        public Image Image { get; set; }
        /// <summary>
        /// Neither value reaches the control made for the element, so no tooltip or accessible text
        /// shows here, unlike Telerik.
        /// </summary>
        public string ToolTipText { get; set; }
        public string AccessibleDescription { get; set; }
        public event EventHandler Click;
        public event MouseEventHandler MouseDown;

        public virtual string Text { get => text; set { text = value ?? ""; if (View != null) View.Text = text; } }
        public ElementVisibility Visibility { get => visibility; set { visibility = value; if (View != null) View.Visible = value == ElementVisibility.Visible; } }
        public bool Enabled { get => enabled; set { enabled = value; if (View != null) View.Enabled = value; } }

        internal virtual Control CreateView() => new Label { Text = Text, AutoSize = true };

        internal Control GetView()
        {
            if (View == null)
            {
                View = CreateView();
                View.Visible = visibility == ElementVisibility.Visible;
                View.Enabled = enabled;
                View.MouseDown += (s, e) => MouseDown?.Invoke(this, e);
            }
            return View;
        }

        public virtual void PerformClick() => Click?.Invoke(this, EventArgs.Empty);
    }

    public class RadItem : RadElement { }

    public class RadItemOwnerCollection : List<RadItem>
    {
        public void AddRange(params RadItem[] items) => base.AddRange(items);
    }
}

namespace Telerik.WinControls.Localization
{
    public static class LocalizationProvider<T> where T : class
    {
        public static T CurrentProvider { get; set; }
    }
}

namespace Telerik.WinControls.UI.Localization
{
    public class RadDockLocalizationProvider
    {
        /// <summary>
        /// Returns the id itself; Telerik's provider returns the English text for each id.
        /// </summary>
        public virtual string GetLocalizedString(string id) => id;
    }
}

namespace Telerik.WinControls.Themes
{
    /// <summary>
    /// Each theme here only carries its name; in Telerik, creating a theme component loads that
    /// theme for use.
    /// </summary>
    public class RadThemeComponentBase : Component
    {
        public string ThemeName { get; }
        protected RadThemeComponentBase(string name) { ThemeName = name; }
    }
    public class Office2010BlackTheme : RadThemeComponentBase { public Office2010BlackTheme() : base("Office2010Black") { } }
    public class Office2010BlueTheme : RadThemeComponentBase { public Office2010BlueTheme() : base("Office2010Blue") { } }
    public class Office2010SilverTheme : RadThemeComponentBase { public Office2010SilverTheme() : base("Office2010Silver") { } }
    public class HighContrastBlackTheme : RadThemeComponentBase { public HighContrastBlackTheme() : base("HighContrastBlack") { } }
    public class VisualStudio2012DarkTheme : RadThemeComponentBase { public VisualStudio2012DarkTheme() : base("VisualStudio2012Dark") { } }
    public class VisualStudio2012LightTheme : RadThemeComponentBase { public VisualStudio2012LightTheme() : base("VisualStudio2012Light") { } }
    public class Windows8Theme : RadThemeComponentBase { public Windows8Theme() : base("Windows8") { } }
}

namespace Telerik.WinControls.UI
{
    using Telerik.WinControls.Enumerations;

    public class RadButtonElement : RadItem
    {
        internal override Control CreateView()
        {
            var b = new Button { Text = Text, AutoSize = true, Image = Image, TextImageRelation = TextImageRelation.ImageAboveText };
            b.Click += (s, e) => PerformClick();
            return b;
        }
    }

    public class RadToggleButtonElement : RadButtonElement
    {
        private ToggleState state;
        public event EventHandler CheckStateChanged;

        public ToggleState ToggleState
        {
            get => state;
            set
            {
                if (state == value) return;
                state = value;
                if (View is CheckBox c) c.Checked = value == ToggleState.On;
                CheckStateChanged?.Invoke(this, EventArgs.Empty);
            }
        }
        public bool IsChecked { get => state == ToggleState.On; set => ToggleState = value ? ToggleState.On : ToggleState.Off; }
        public bool Checked { get => IsChecked; set => IsChecked = value; }
        public CheckState CheckState { get => IsChecked ? CheckState.Checked : CheckState.Unchecked; set => IsChecked = value == CheckState.Checked; }

        protected virtual Appearance Look => Appearance.Button;

        internal override Control CreateView()
        {
            var c = new CheckBox { Text = Text, AutoSize = true, Appearance = Look, Checked = IsChecked, AutoCheck = false };
            c.Click += (s, e) => { IsChecked = !IsChecked; PerformClick(); };
            return c;
        }
    }

    public class RadCheckBoxElement : RadToggleButtonElement
    {
        protected override Appearance Look => Appearance.Normal;
    }

    public class RadLabelElement : RadItem { }

    public class RadProgressBarElement : RadItem
    {
        private int value1;
        /// <summary>
        /// The bar is set only if it is already shown, and the value is clamped to 0-100; a bar
        /// made later by CreateView starts empty, whereas Telerik draws the element's current
        /// Value1.
        /// </summary>
        public int Value1 { get => value1; set { value1 = value; if (View is ProgressBar p) p.Value = Math.Max(0, Math.Min(100, value)); } }
        internal override Control CreateView() => new ProgressBar { Width = 120 };
    }

    public class RadMenuItem : RadItem
    {
        public RadMenuItem() { }
        public RadMenuItem(string text) { Text = text; }
        public bool IsChecked { get; set; }
        /// <summary>
        /// Ignored when the menu is built; Telerik aligns the item's text by it.
        /// </summary>
        public ContentAlignment TextAlignment { get; set; }
    }

    public class RadMenuSeparatorItem : RadItem { }

    public class RadDropDownMenu
    {
        public RadItemOwnerCollection Items { get; } = new RadItemOwnerCollection();

        internal ContextMenuStrip ToStrip()
        {
            var strip = new ContextMenuStrip();
            foreach (var i in Items)
            {
                if (i is RadMenuSeparatorItem) { strip.Items.Add(new ToolStripSeparator()); continue; }
                var m = new ToolStripMenuItem(i.Text, i.Image) { Enabled = i.Enabled, Visible = i.Visibility == ElementVisibility.Visible, Checked = (i as RadMenuItem)?.IsChecked == true };
                var item = i;
                m.Click += (s, e) => item.PerformClick();
                strip.Items.Add(m);
            }
            return strip;
        }
    }

    public class RadDropDownButtonElement : RadButtonElement
    {
        public RadDropDownMenu DropDownMenu { get; } = new RadDropDownMenu();
        public RadItemOwnerCollection Items => DropDownMenu.Items;

        internal override Control CreateView()
        {
            var b = new Button { Text = Text + " \u25BE", AutoSize = true, Image = Image, TextImageRelation = TextImageRelation.ImageAboveText };
            b.Click += (s, e) => DropDownMenu.ToStrip().Show(b, new Point(0, b.Height));
            return b;
        }
    }

    public class RadSplitButtonElement : RadDropDownButtonElement
    {
        /// <summary>
        /// Ignored: clicking opens the menu, whereas Telerik's split button runs the default item's
        /// click from its button part.
        /// </summary>
        public RadItem DefaultItem { get; set; }
    }

    public class RadRibbonBarGroup : RadItem
    {
        public RadItemOwnerCollection Items { get; } = new RadItemOwnerCollection();

        internal override Control CreateView()
        {
            var box = new GroupBox { Text = Text, AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink };
            // Not docked: a docked panel leaves the box at its default width; placed, it sizes the box to the elements.
            var flow = new FlowLayoutPanel { Location = new Point(3, 16), AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink, WrapContents = false };
            foreach (var i in Items) flow.Controls.Add(i.GetView());
            box.Controls.Add(flow);
            return box;
        }
    }

    public class RibbonTab : RadItem
    {
        internal RadRibbonBar Owner;
        public RadItemOwnerCollection Items { get; } = new RadItemOwnerCollection();
        public bool IsSelected
        {
            get => Owner != null && Owner.Tabs.SelectedTab == View;
            set { if (value && Owner != null) Owner.Tabs.SelectedTab = (TabPage)GetView(); }
        }

        internal override Control CreateView()
        {
            var page = new TabPage(Text);
            // Groups past the window's edge are reached by scrolling, as the real ribbon collapses them.
            var flow = new FlowLayoutPanel { Dock = DockStyle.Fill, WrapContents = false, AutoScroll = true };
            foreach (var i in Items) flow.Controls.Add(i.GetView());
            page.Controls.Add(flow);
            return page;
        }
    }

    /// <summary>
    /// No control here reads these texts; Telerik shows them in the ribbon's menus.
    /// </summary>
    public class RibbonBarLocalizationSettings
    {
        public string ShowQuickAccessMenuBelowItemText { get; set; }
        public string ShowQuickAccessMenuAboveItemText { get; set; }
        public string MinimizeRibbonItemText { get; set; }
        public string MaximizeRibbonItemText { get; set; }
    }

    public class RadQuickAccessToolBar
    {
        public RadItemOwnerCollection Items { get; } = new RadItemOwnerCollection();
        public void SetItemVisibility(RadItem item, bool visible) =>
            item.Visibility = visible ? ElementVisibility.Visible : ElementVisibility.Collapsed;
    }

    /// <summary>The backstage (file) view: its buttons as a menu under the start button.</summary>
    public class RadRibbonBarBackstageView : Component
    {
        public RadItemOwnerCollection Items { get; } = new RadItemOwnerCollection();
        public bool Enabled { get; set; } = true;
        public System.Windows.Forms.Control.ControlCollection Controls => Page.Controls;
        internal BackstageViewPage Page = new BackstageViewPage();
        internal Form Popup;
        public void HidePopup() { Popup?.Hide(); }

        internal void ShowPopup(Control owner)
        {
            if (!Enabled) return;
            if (Popup == null)
            {
                Popup = new Form { Text = "", Size = new Size(640, 420), StartPosition = FormStartPosition.CenterParent, ShowInTaskbar = false };
                var left = new FlowLayoutPanel { Dock = DockStyle.Left, Width = 160, FlowDirection = FlowDirection.TopDown };
                foreach (var i in Items) left.Controls.Add(i.GetView());
                Page.Dock = DockStyle.Fill;
                Popup.Controls.Add(Page);
                Popup.Controls.Add(left);
                Popup.FormClosing += (s, e) => { if (e.CloseReason == CloseReason.UserClosing) { e.Cancel = true; Popup.Hide(); } };
            }
            Popup.Show(owner.FindForm());
        }
    }

    public class BackstageButtonItem : RadButtonElement { }

    public class BackstageTabItem : RadButtonElement
    {
        /// <summary>
        /// Clicking the item never shows this page here; in Telerik, selecting a backstage tab item
        /// shows its page.
        /// </summary>
        public BackstageViewPage Page { get; set; }
    }

    public class BackstageViewPage : Panel { }

    public class RadRibbonBar : Control
    {
        internal readonly TabControl Tabs = new TabControl { Dock = DockStyle.Fill };
        private readonly FlowLayoutPanel quick = new FlowLayoutPanel { Dock = DockStyle.Top, Height = 28 };
        private readonly Button start = new Button { Dock = DockStyle.Left, Width = 60, Text = "File" };
        private bool expanded = true;
        private bool built;

        public RadRibbonBar()
        {
            Dock = DockStyle.Top;
            Height = 150;
            quick.Controls.Add(start);
            start.Click += (s, e) => BackstageControl?.ShowPopup(this);
        }

        public List<RibbonTab> CommandTabs { get; } = new List<RibbonTab>();
        public RadQuickAccessToolBar QuickAccessToolBar { get; } = new RadQuickAccessToolBar();
        public IEnumerable<RadItem> QuickAccessToolBarItems => QuickAccessToolBar.Items;
        public RadRibbonBarBackstageView BackstageControl { get; set; }
        public RibbonBarLocalizationSettings LocalizationSettings { get; } = new RibbonBarLocalizationSettings();
        public bool QuickAccessToolbarBelowRibbon { get; set; }
        public Image StartButtonImage { get => start.Image; set { start.Image = value; start.Text = value == null ? "File" : ""; } }
        public bool Expanded { get => expanded; set { expanded = value; Height = value ? 150 : 60; } }

        /// <summary>
        /// Tabs and quick access items are taken once, on first creation, so ones added later never
        /// show, unlike Telerik, where the ribbon updates.
        /// </summary>
        protected override void OnCreateControl()
        {
            if (!built)
            {
                built = true;
                foreach (var t in CommandTabs) { t.Owner = this; Tabs.TabPages.Add((TabPage)t.GetView()); }
                foreach (var q in QuickAccessToolBar.Items) quick.Controls.Add(q.GetView());
                Controls.Add(Tabs);
                Controls.Add(quick);
            }
            base.OnCreateControl();
        }
    }

    public class RadStatusStrip : Control
    {
        private readonly FlowLayoutPanel flow = new FlowLayoutPanel { Dock = DockStyle.Fill };
        public RadStatusStrip() { Dock = DockStyle.Bottom; Height = 24; Controls.Add(flow); }
        public RadItemOwnerCollection Items { get; } = new RadItemOwnerCollection();
        protected override void OnCreateControl()
        {
            // Items are taken only while the flow is empty, so items added after the strip is
            // created never show, unlike Telerik.
            if (flow.Controls.Count == 0) foreach (var i in Items) flow.Controls.Add(i.GetView());
            base.OnCreateControl();
        }
    }

    public class RadContextMenu : Component
    {
        public RadContextMenu() { }
        public RadContextMenu(IContainer container) { container.Add(this); }
        public RadItemOwnerCollection Items => menu.Items;
        private readonly RadDropDownMenu menu = new RadDropDownMenu();
        public void Show(Control control, Point p) => menu.ToStrip().Show(control, p);
    }

    /// <summary>
    /// A plain form here; Telerik's ribbon form draws the ribbon into its title bar.
    /// </summary>
    public class RadRibbonForm : Form { }
}
