/*
 * Builds and runs the ribbon main window. The constructor restores saved window settings and looks
 * up the singleton services. It wires ribbon buttons, drop-down menus and service events, then
 * attaches the form to the view controller as its view. The view controller's model, cast to
 * HitPosition, is the state shared by most handlers: toggle buttons write the geometry case,
 * insulating width and balcony type into it, and ModelPropertyChanged brings the buttons back in
 * line when the design code or case changes. Loading and saving go through the load-save service.
 * On load the form restores a restoration file or a command-line file; on closing it stores the
 * layout and settings and deactivates plug-ins.
 */
using System;
using System.Windows.Forms;
using System.Windows.Forms.Integration;
using System.Collections.Generic;
using System.Linq;
using System.ComponentModel;
using System.Reflection;
using System.Globalization;

using HIT.Contract;
using HIT.Project;

using FentaVan.IO;
using SellaVia.Common;
using SellaVia.Data;
using HIT.Services;
using HIT.Windows.Host.Properties;
using HIT.Windows.Host.Dialogs;
using System.Diagnostics;
using SellaVia.Globalization;
using HIT.Windows.Docking;
using Telerik.WinControls;
using Telerik.WinControls.UI;
using Telerik.WinControls.Localization;
using FentaVan.WPF.Controls.RecentControl;
using System.Configuration;
using System.Threading;

using SellaVia.Log;
using WPFControls=SellaVia.WPF.Controlls.LogDialog;
using HIT.Data.Elements.Factories;
using SellaVia.Math;
using SellaVia.SoftRegAuto;
using SellaVia.SoftReg;
using Update=SellaVia.Update.WpfDialog;
using SellaVia.Update.WpfDialog;
using HIT.ChartControl;
using HIT.Graphic;
using SellaVia.Design.Images.GDI;
using Telerik.WinControls.UI.Localization;
using Telerik.WinControls.Themes;
using System.Drawing;

namespace HIT.Windows.Host
{
    // 041's HIT.Resources namespace would hide this assembly's resources.
    using Resources = HIT.Windows.Host.Properties.Resources;

    public partial class frmMain : RadRibbonForm, ILoadSaveDocument, IView
    {
        #region Fields

        /// <summary>
        /// Created in the constructor only outside MBControlled mode, so it stays null in that
        /// mode; SetWindowTitle and Form1_FormClosing test it for null before use.
        /// </summary>
        private ILoadSaveService loadSaveService = null;
        /// <summary>
        /// Concrete DockingService cast from the IDockingService singleton. It receives radDock1 in
        /// the constructor and later supplies the layout controller with its project explorer, the
        /// view menu entries, layout reset/load/save and state saving on close.
        /// </summary>
        private DockingService dockingService = null;
        /// <summary>
        /// Holds the current design code: the design-code menu sets it by ID string, and
        /// DesignCodeChanged reads Code and Code.ID back from it.
        /// </summary>
        private IDesignCodeService designCodeService = null;
        /// <summary>
        /// Assigned in InitValidation; its Status decides whether the calculation button is
        /// enabled.
        /// </summary>
        private IValidatingController validatingController = null;
        /// <summary>
        /// Its Model is the current position; almost every handler here casts it to HitPosition at
        /// the moment it runs, not when the handler is built.
        /// </summary>
        private IViewController viewController = null;
        /// <summary>
        /// Kept in step with the model's Geometry.GeometryCase by the case and balcony toggle
        /// handlers and by DesignCodeChanged.
        /// </summary>
        private IGeometryCaseService geometryCaseService = null;
        /// <summary>
        /// Set in InitCalculation and used by the clear-results button; LoadFile uses its own local
        /// variable of the same name.
        /// </summary>
        ICalculation calculation = null;
        /// <summary>
        /// The last configured plug-in whose PlugIn text contains "DXFElementGraphic"; it stays
        /// null when there is no plug-in section or no match, and the DXF graphic button then does
        /// nothing.
        /// </summary>
        private PlugInProxy dxfGraphicPlugIn = null;
        /// <summary>
        /// May be null; the plus group is then collapsed, and every check in this class treats a
        /// null service the same as a disabled one.
        /// </summary>
        IPlusService plusService = null;
        /// <summary>
        /// Singleton project data. Its Changed flag is what DataChanged reports, and it is reset
        /// after each load, save and new project.
        /// </summary>
        HitData AppData = null;
        /// <summary>
        /// Plug-ins read from the "PlugIns" configuration section; null when the section is
        /// missing, and FormClosing checks for that before deactivating them.
        /// </summary>
        List<PlugInProxy> plugIns;
        /// <summary>
        /// Trace switch; ModelPropertyChanged reads its TraceInfo flag, so it must be set before
        /// the view is attached.
        /// </summary>
        private HITTraceSwitch TSW = null;

        #endregion

        /// <summary>
        /// The order matters. The view controller is disabled while the ribbon is built and wired,
        /// and it is enabled and refreshed only near the end, after Attach, so the first refresh
        /// meets fully wired buttons and menus.
        /// </summary>
        public frmMain()
        {
            InitializeComponent();

            // Restores window bounds and quick-access settings and sets isHighDPI. It must run
            // before InitButtonEvents, because that calls
            // SetRadButtonElementPrintExportVisibility, which reads the flag.
            InitSettings();

            TSW = ApplicationServices.GetInstance().GetService<ITraceSwitch>() as HITTraceSwitch;

            viewController = ApplicationServices.getSingletonService<IViewController>();
            // Kept disabled during set-up and switched back on near the end of the constructor.
            viewController.Enabled = false;
            AppData = HitData.GetInstance();
            // The session starts with no unsaved changes, so closing right away raises no save
            // question.
            AppData.Changed = false;

            designCodeService = ApplicationServices.getSingletonService<IDesignCodeService>();
            geometryCaseService = ApplicationServices.getSingletonService<IGeometryCaseService>();

            // Sets the plusService field before InitDesignCodesDropDownList and
            // SetRadButtonElementPrintExportVisibility read it.
            InitPlusService();

            // These only hook click handlers; the handlers read the model when clicked, so no
            // model is needed yet.
            InitCaseToggleButtons();
            InitBalconyToggleButtons();
            InitInsulatingWidthToggleButtons();

            dockingService = ApplicationServices.getSingletonService<IDockingService>() as HIT.Windows.Docking.DockingService;
            // The dock control must be given to the docking service before the view menu and the
            // project explorer are used.
            dockingService.Dock = radDock1;

            new DesignCodeServiceStartUpCommand().Run();
            new GeometryCaseServiceStartUpCommand().Run();

            // From here the view controller can reach this form as an IView, whose member here is
            // ModelPropertyChanged.
            this.viewController.Attach(this);

            if (!this.IsMBControled)
            {
                // The service gets this form as its ILoadSaveDocument, so it can call back
                // DataChanged, LoadFile and SaveFile. The filter limits its file dialogs to .hit
                // files.
                this.loadSaveService = FentaVan.IO.Factory.GetLoadSaveService(this as ILoadSaveDocument);
                this.loadSaveService.Filter = "HIT (*.hit)|*.hit";
            }
            // In MBControlled mode loadSaveService is null here, so the title is just the product
            // name.
            SetWindowTitle();
            // The theme comes from settings, with "Office2010Black" as the default. SetThemeName
            // also redraws the start button image, whose text color depends on the theme.
            SetThemeName(SellaVia.Setting.GetValue<string>("Options", "Theme", "Office2010Black"));

            // Each menu builder below that starts with Clear can be run again safely; plus-service
            // events rebuild the design-code menu this way.
            InitButtonEvents();
            InitDesignCodesDropDownList();
            InitPrintAndPreViewDropDownList();
            InitProjectDropDownList();
            InitLanguageDropDownList();
            InitThemesDropDownList();
            InitViewsDropDownList();
            InitLayoutDropDownList();
            InitHelpDropDownList();
            InitContextMenu();
            InitPlugInsDropDownList();
            InitCalculation();
            InitValidation();

            // Selects the second ribbon tab at start-up.
            this.ribbonTab1.IsSelected = false;
            this.ribbonTab2.IsSelected = true;

            // In MBControlled mode the backstage view, the quick-access load and save buttons,
            // parts list, tender specification, registration, radRibbonBarGroup4 and the system
            // group are all disabled.
            this.radRibbonBarBackstageView1.Enabled = (!this.IsMBControled);
            this.radButtonElement_QuickAccessLoad.Enabled = (!this.IsMBControled);
            this.radButtonElement_QuickAccessSave.Enabled = (!this.IsMBControled);

            this.radButtonElementPartsList.Enabled = (!this.IsMBControled);
            this.radButtonElementTenderSpecification.Enabled = (!this.IsMBControled);
            // Registration is offered only outside MBControlled mode, and only when the runtime
            // environment name equals "Local" (ignoring case) or StartWithoutRemoteProtocol is
            // set.
            this.radButtonElementRegistration.Enabled = (!this.IsMBControled) &&
                 ((SellaVia.Environments.GetTypeOfRuntimeEnvironment().Equals("Local", StringComparison.InvariantCultureIgnoreCase))
                 || ProgramProperties.StartWithoutRemoteProtocol);
            this.radRibbonBarGroup4.Enabled = (!this.IsMBControled);
            this.radRibbonBarGroupSystem.Enabled = (!this.IsMBControled);

            // Set-up is done, so the view controller is switched on again and refreshed to fill
            // the ribbon from the model.
            viewController.Enabled = true;
            viewController.Refresh();

            // BeginInvoke needs a window handle; CreateGraphics in InitSettings has already forced
            // its creation. The expanded state, default true, is applied only when the message
            // loop runs, after construction has finished.
            this.BeginInvoke(new Action(() => { this.radRibbonBar1.Expanded = SellaVia.Setting.GetValue<bool>("MainForm", "RibbonBarExpanded", true); }));

            // Routes RadDock's built-in texts through the host's own localization provider.
            LocalizationProvider<RadDockLocalizationProvider>.CurrentProvider = new HitDockLocalizationProvider();

            // Ribbon menu texts come from this assembly's resources; CultureChanged sets them
            // again after a language switch.
            this.radRibbonBar1.LocalizationSettings.ShowQuickAccessMenuBelowItemText = Resources.ShowBelowTheRibbon;
            this.radRibbonBar1.LocalizationSettings.MinimizeRibbonItemText = Resources.MinimizeTheRibbon;
            this.radRibbonBar1.LocalizationSettings.ShowQuickAccessMenuAboveItemText = Resources.ShowAboveTheRibbon;
            this.radRibbonBar1.LocalizationSettings.MaximizeRibbonItemText = Resources.MaximizeTheRibbon;

            // The language service may be absent; without it, CultureChanged is never subscribed
            // and texts stay in the start-up language.
            this.m_LanguageService = ApplicationServices.getSingletonService<ILanguageService>();
            if (this.m_LanguageService != null)
                this.m_LanguageService.CultureChanged += new EventHandler(CultureChanged);
        }

        #region Implementation of ILoadSaveDocument
        /// <summary>
        /// Checks the changes of the Project and all its data. 
        /// </summary>
        /// <returns></returns>
        public bool DataChanged()
        {
            // Reports the project data's Changed flag, which load, save and new project reset to
            // false.
            return AppData.Changed;
        }
        /// <summary>
        /// Loads the current default file.
        /// </summary>
        /// <returns></returns>
        public bool LoadFile()
        {
            // An empty name makes the private overload load loadSaveService.FileName instead of a
            // restoration file.
            return this.LoadFile(String.Empty);
        }
        /// <summary>
        /// Saves the current file.
        /// </summary>
        /// <returns></returns>
        public bool SaveFile()
        {
            // Writes to the load-save service's current file name and updates the title before
            // clearing Changed. It always reports success.
            this.Cursor = Cursors.WaitCursor;
            this.AppData.Save(this.loadSaveService.FileName);
            SetWindowTitle();
            this.AppData.Changed = false;
            this.Cursor = Cursors.Default;
            return true;
        }
       #endregion // Implementation of ILoadSaveDocument

        #region Private Methods

        bool IsMBControled
        {
            // True only when ProgramMode is MBControlled; many buttons and the file handling
            // depend on it.
            get { return ProgramProperties.ProgramMode == EProgramMode.MBControlled; }
        }

        /// <summary>
        /// Shows recent files, runs the result controller, then loads start-up data according to
        /// the program mode.
        /// </summary>
        private void Form1_Load(object sender, EventArgs e)
        {
            // Without WPF (Mono) the recent-files panel stays empty and the rest still runs.
            try { ShowRecentFiles(); }
            catch (System.IO.FileNotFoundException) { }
            // resultController is a field declared in the other part of this partial class.
            resultController.Run();


            if (IsMBControled)
            {
                // In MBControlled mode the ImbAECService loads the data, if that service is
                // registered.
                var service = ApplicationServices.getSingletonService<ImbAECService>();
                if (service != null)
                    service.Load();
            }
            else
            {
                // A restoration file takes precedence over a file named on the command line.
                var fiRes = new SellaVia.Data.WPF.Restoration.Restoration().GetRestorationFileInfo(this.AppData.RestorationFiles);
                if (fiRes != null)
                    this.LoadFile(fiRes.FullName);
                else if (Environment.GetCommandLineArgs().GetUpperBound(0) > 0)
                {
                    var cmdLineArgs = Environment.GetCommandLineArgs();
                    if (System.IO.File.Exists(cmdLineArgs[1]))
                        this.loadSaveService.Load(cmdLineArgs[1]);
                }
                // The background update check runs only in normal mode, and only when both the
                // program property and the user option allow it (no options service, as without
                // WPF: no check).
                if (ProgramProperties.StartWithUpdateCheck &&
                    ApplicationServices.GetInstance().GetService<IOptionsService>()?.IsSearchForProgramUpdates.Value == true)
                    new BackgroundUpdateCheck().Start();
            }
        }

        /// <summary>
        /// NoInlining keeps the WPF types inside this method. If their assembly is missing, the
        /// FileNotFoundException is raised when this method is compiled, at the call site in
        /// Form1_Load where it is caught, and not when Form1_Load itself is compiled.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void ShowRecentFiles()
        {
            // A WinForms ElementHost fills the recent-files panel and hosts the WPF RecentControl.
            ElementHost host = new ElementHost();
            host.Dock = DockStyle.Fill;
            this.recentFilePanel.Controls.Add(host);
            RecentControl recentControl = new RecentControl();
            recentControl.InitializeComponent();
            host.Child = recentControl;
        }

        private void Form1_FormClosing(object sender, FormClosingEventArgs e)
        {
            // In MBControlled mode the data is saved through ImbAECService and closing is never
            // cancelled here. Otherwise, closing is cancelled only when the load-save service
            // exists and SecurityQuestion returns false.
            if (IsMBControled)
            {
                var service = ApplicationServices.getSingletonService<ImbAECService>();
                if (service != null)
                    service.Save();
            }
            else
            {
                e.Cancel = (this.loadSaveService != null &&
                        !loadSaveService.SecurityQuestion());
            }
            // Layout, settings and plug-in deactivation are handled only when the window really
            // closes.
            if (!e.Cancel)
            {
                dockingService.SaveState();
                SaveSettings();
                if (this.plugIns != null)
                    this.plugIns.ForEach((n) => { n.PlugIn.DeActivate(); });
            }
        }

        /// <summary>
        /// A non-empty name loads that restoration file and clears the load-save file name, so the
        /// title shows only the product name and a later save has no file to write over. An empty
        /// name reloads loadSaveService.FileName.
        /// </summary>
        private bool LoadFile(string restorationFileName)
        {
            this.Cursor = Cursors.WaitCursor;
            this.viewController.Enabled = false;

            // Clear current position
            var backUp = this.viewController.Model;
            // The model is cleared first. If the load installs no new model, the previous one is
            // put back below.
            this.viewController.Model = null;

            if (restorationFileName.Length > 0)
            {
                this.AppData.LoadRestoration(restorationFileName);
                this.loadSaveService.FileName = String.Empty;
            }
            else
            {
                this.AppData.Load(this.loadSaveService.FileName);
            }

            if (this.viewController.Model == null)
            {
                // The kept model also becomes the template for new positions.
                this.viewController.Model = backUp;
                StructureComponent.SpecificationForNewPosition = backUp as StructurePosition;
            }

            this.viewController.Enabled = true;
            this.viewController.Refresh();
            (dockingService.LayoutController.ProjectExplorer as SellaVia.Data.frmProjectExplorer).Refresh();
            // Loading counts as an unchanged state, so the save question is not raised right after
            // a load.
            this.AppData.Changed = false;

            // A calculation is started after every load, restoration loads included.
            var calculation = ApplicationServices.getSingletonService<ICalculation>();
            calculation.Start();
            SetWindowTitle();
            this.Cursor = Cursors.Default;
            // Loads can be started from the backstage view, so its popup is closed here.
            this.radRibbonBar1.BackstageControl.HidePopup();
            return true;
        }

        /// <summary>
        /// Product name alone, or with the file name and extension appended; for example, a file
        /// name ending in "\\x\\a.hit" gives "&lt;product&gt; - a.hit".
        /// </summary>
        private void SetWindowTitle()
        {
            String title = HITGlobal.ProductName();
            if( this.loadSaveService != null &&  loadSaveService.FileName.Length > 0)
               title +=  " - " + new System.IO.FileInfo(loadSaveService.FileName).Name;
            this.Text = title;
        }

        /// <summary>
        /// Sets the theme for the whole application, then redraws the start button image to suit
        /// it.
        /// </summary>
        private void SetThemeName(string themeName)
        {
            Telerik.WinControls.ThemeResolutionService.ApplicationThemeName = themeName;
            InitStartButtonImage();
        }

        /// <summary>
        /// Modal hints dialog owned by this window.
        /// </summary>
        private void ShowHints()
        {
            Hints form = new Hints();
            form.Owner = this;
            form.ShowDialog();
        }

        /// <summary>
        /// Turns every toggle in the system group off, then turns on the one whose Tag string
        /// equals the model's GeometryCase. It then hides the Case1_3 button when concrete is on
        /// and the second-bearingway button when steel is on, so the balcony toggles must already
        /// match the model; DesignCodeChanged runs before GeometryCaseChanged for that reason.
        /// </summary>
        private void SetCaseToggleButtonsState()
        {
            var Pos = this.viewController.Model as HitPosition;

            this.radRibbonBarGroupSystem.Items.OfType<RadToggleButtonElement>().ToList().ForEach(n => n.ToggleState = Telerik.WinControls.Enumerations.ToggleState.Off);

            this.radRibbonBarGroupSystem.Items.OfType<RadToggleButtonElement>()
                .Where(n => Pos.Geometry.GeometryCase.Equals(n.Tag.ToString())).FirstOrDefault()
                .ToggleState = Telerik.WinControls.Enumerations.ToggleState.On;

            if (this.radToggleButtonElementConcrete.ToggleState == Telerik.WinControls.Enumerations.ToggleState.On)
                this.radToggleButtonCase1_3.Visibility = Telerik.WinControls.ElementVisibility.Collapsed;
            if (this.radToggleButtonElementSteel.ToggleState == Telerik.WinControls.Enumerations.ToggleState.On)
                this.radToggleButton2ndBearingway.Visibility = Telerik.WinControls.ElementVisibility.Collapsed;
        }

        /// <summary>
        /// Same off-then-on pattern. Here the Tags are EInsulatingWidth values, set in
        /// InitInsulatingWidthToggleButtons, compared to the model's InsulatingWidth.
        /// </summary>
        private void SetInsulatingWidthToggleButtonsState()
        {
            var Pos = this.viewController.Model as HitPosition;

            this.radRibbonBarGroupInsulatingWidth.Items.OfType<RadToggleButtonElement>().ToList().ForEach(n => n.ToggleState = Telerik.WinControls.Enumerations.ToggleState.Off);

            this.radRibbonBarGroupInsulatingWidth.Items.OfType<RadToggleButtonElement>()
                .Where(n => Pos.GeneralStatements.InsulatingWidth == (EInsulatingWidth)n.Tag).FirstOrDefault()
                .ToggleState = Telerik.WinControls.Enumerations.ToggleState.On;
        }

        /// <summary>
        /// Case "Case1_3" means a steel balcony: steel is on and only the Case1_3 button stays
        /// visible. Any other case means concrete: the Case1_3 button is hidden. All buttons are
        /// made visible first so that an earlier hide is undone.
        /// </summary>
        private void SetBalconyToggleButtonsState()
        {
            var Pos = this.viewController.Model as HitPosition;

            if (Pos.Geometry.GeometryCase == "Case1_3")
            {
                this.radToggleButtonElementSteel.ToggleState = Telerik.WinControls.Enumerations.ToggleState.On;
                this.radToggleButtonElementConcrete.ToggleState = Telerik.WinControls.Enumerations.ToggleState.Off;
                //All
                this.radRibbonBarGroupSystem.Items.OfType<RadToggleButtonElement>().ToList().ForEach(n => n.Visibility = ElementVisibility.Visible);

                this.radRibbonBarGroupSystem.Items.OfType<RadToggleButtonElement>().Where(n => (string)n.Tag != "Case1_3").ToList()
                    .ForEach(n => n.Visibility = ElementVisibility.Collapsed);
            }
            else
            {
                this.radToggleButtonElementConcrete.ToggleState = Telerik.WinControls.Enumerations.ToggleState.On;
                this.radToggleButtonElementSteel.ToggleState = Telerik.WinControls.Enumerations.ToggleState.Off;
                //All
                this.radRibbonBarGroupSystem.Items.OfType<RadToggleButtonElement>().ToList().ForEach(n => n.Visibility = ElementVisibility.Visible);

                this.radRibbonBarGroupSystem.Items.OfType<RadToggleButtonElement>().Where(n => (string)n.Tag == "Case1_3").ToList()
                    .ForEach(n => n.Visibility = ElementVisibility.Collapsed);
            }
        }

        /// <summary>
        /// Only Maximized is restored as it is; Minimized or any other value falls back to Normal,
        /// so the window never starts minimized.
        /// </summary>
        private void InitSettings()
        {
            var windowState = SellaVia.Setting.GetValue<FormWindowState>("Options", "FormWindowState", FormWindowState.Normal);
            switch (windowState)
            {
                case FormWindowState.Maximized:
                    this.WindowState = FormWindowState.Maximized;
                    break;
                default:
                    this.WindowState = FormWindowState.Normal;
                    break;
            }
            
            // Saved bounds are used when present; otherwise the designer's values remain.
            this.Left = SellaVia.Setting.GetValue<int>("MainForm", "Left", this.Left);
            this.Top = SellaVia.Setting.GetValue<int>("MainForm", "Top", this.Top);
            this.Height = SellaVia.Setting.GetValue<int>("MainForm", "Height", this.Size.Height);
            this.Width = SellaVia.Setting.GetValue<int>("MainForm", "Width", this.Size.Width);

            // Each quick-access button's visibility is read under its own Name in the
            // "QuickAccess" section, with its current visibility as the default.
            this.radRibbonBar1.QuickAccessToolBar.Items.OfType<RadButtonElement>().ToList().ForEach(n =>
                this.radRibbonBar1.QuickAccessToolBar.SetItemVisibility(n, 
                    SellaVia.Setting.GetValue<Telerik.WinControls.ElementVisibility>("QuickAccess", n.Name, n.Visibility) ==
                    Telerik.WinControls.ElementVisibility.Visible));

           this.radRibbonBar1.QuickAccessToolbarBelowRibbon =  
                SellaVia.Setting.GetValue<bool>("QuickAccess", "QuickAccessToolBarPosition", 
                false);

            // CreateGraphics also forces the window handle to exist, which BeginInvoke in the
            // constructor needs.
            using (Graphics g = this.CreateGraphics())
            {
                // Anything above 96 DPI (100 % scaling) counts as high DPI; the extra .1 absorbs
                // float rounding. For example, 120 DPI gives true and 96 gives false.
                this.isHighDPI = g.DpiX > 96.1;
            }
        }

        /// <summary>
        /// Wires the plus-version group to the plus service, or hides the group when no service is
        /// registered.
        /// </summary>
        private void InitPlusService()
        {
            plusService = ApplicationServices.getSingletonService<IPlusService>();
            if (plusService != null)
            {

                // Each reported property change, known or not, ends by re-evaluating the
                // print-export button's visibility, which depends on plusService.Enabled.
                plusService.PropertyChanged += new PropertyChangedEventHandler((sender, e) =>
                {
                    switch (e.PropertyName)
                    {
                        case "IsUnlock":
                            this.radRibbonBarGroupPlusVersion.Visibility = plusService.IsUnlock ? ElementVisibility.Visible : ElementVisibility.Collapsed;
                            break;
                        case "IsActive":
                            this.radCheckBoxElementPlusVersion.Checked = plusService.Enabled;
                            // A change in activation or in "all codes" availability changes which
                            // design codes are listed, so the menu is rebuilt.
                            this.InitDesignCodesDropDownList();
                            break;
                        case "IsAllAvailableDesignCodes":
                            this.InitDesignCodesDropDownList();
                            break;

                    }
                    this.SetRadButtonElementPrintExportVisibility();
                });

                // The checkbox drives the service's Enabled flag, and the plus options button is
                // usable only while it is enabled.
                radCheckBoxElementPlusVersion.CheckStateChanged += (sender, e) =>
                {
                    plusService.Enabled = radCheckBoxElementPlusVersion.Checked;
                    this.radButtonElementPlusVersion.Enabled = plusService.Enabled;
                };


                radButtonElementPlusVersion.Click += (sender, e) =>
                {
                    plusService.ShowOptionsDialogWindow();
                };
            }
            else
            {
                this.radRibbonBarGroupPlusVersion.Visibility = ElementVisibility.Collapsed;
            }
        }

        /// <summary>
        /// Rebuilds the design-code menu. It is called from the constructor and again from
        /// plus-service events, so it clears the items first.
        /// </summary>
        private void InitDesignCodesDropDownList()
        {
            Func<string, string, Image, RadMenuItem> NewRadMenuItem = new Func<string, string, Image, RadMenuItem>(
                 (id, text, image) =>
                 {
                     // Text gets a leading space, and the Tag holds the code ID that the click
                     // handler reads back.
                     RadMenuItem item = new RadMenuItem(" " + text);
                     item.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter;
                     item.Image = image;
                     item.Tag = id;
                     item.Click += new EventHandler((sender, e) =>
                      {
                          var m = (sender as RadMenuItem);
                          // The click selects the code by ID string, then writes the resulting
                          // Code.ID into the current position's DesignCode.
                          designCodeService.SetCodeAsString(m.Tag.ToString());
                          (this.viewController.Model as HitPosition).GeneralStatements.DesignCode = this.designCodeService.Code.ID;
                      });

                     return item;
                 });

            // Maps a country ID to a flag resource; an unknown ID gives null, and the item then
            // has no image.
            Func<string, Image> GetImage = new Func<string, Image>(
                (countryID) =>
                {
                    switch (countryID)
                    {
                        case "EU":
                            return Resources.Flag_EU;
                        case "D":
                            return Resources.Flag_GER;
                        case "NL":
                            return Resources.Flag_NL;
                        case "PL":
                            return Resources.Flag_PL;
                        case "CZ":
                            return Resources.Flag_CSR;
                        case "A":
                            return Resources.Flag_A;
                        case "CH":
                            return Resources.Flag_Swiss;
                        case "GB":
                            return Resources.Flag_GBR;
                        case "S":
                            return Resources.Flag_SWE;
                        case "B":
                            return Resources.Flag_BE;
                        case "US":
                            return Resources.Flag_USA;
                        default:
                            return null;
                    }
                });

            this.radDropDownButtonElementDesignCode.DropDownMenu.Items.Clear();

            // Enabled codes are always listed first.
            this.designCodeService.AvailableCodes.OfType<IDesignCodeEnabled>()
                .Where(n => n.Enabled).ToList()
                .ForEach(n => this.radDropDownButtonElementDesignCode.DropDownMenu.Items
                    .Add(NewRadMenuItem(n.ID, n.ToString(), GetImage(n.ContryID))));

            // Only with an active plus version that allows all codes are disabled codes added,
            // after a separator.
            if (this.plusService != null && this.plusService.Enabled && this.plusService.IsAllAvailableDesignCodes)
            {
                this.radDropDownButtonElementDesignCode.DropDownMenu.Items.Add(new RadMenuSeparatorItem());

                this.designCodeService.AvailableCodes.OfType<IDesignCodeEnabled>()
                    .Where(n => !n.Enabled).ToList()
                    .ForEach(n => this.radDropDownButtonElementDesignCode.DropDownMenu.Items
                        .Add(NewRadMenuItem(n.ID, n.ToString(), GetImage(n.ContryID))));

                // In this branch every menu item, enabled codes included, is usable only when its
                // database file exists; without the plus branch no file check is made.
                var dataBaseService = ApplicationServices.getSingletonService<IHitDataBase>();
                this.radDropDownButtonElementDesignCode.DropDownMenu.Items.OfType<RadMenuItem>().ToList()
                    .ForEach(n =>
                        {
                            var file = dataBaseService.GetDataBaseFileInfo(n.Tag.ToString());
                            n.Enabled = (file != null) && file.Exists;
                        });
            }
        }

        /// <summary>
        /// Lists native language names, limited to the cultures in ProgramProperties.UI_Languages,
        /// each with a flag.
        /// </summary>
        private void InitLanguageDropDownList()
        {

            int selectedLanguageCount;
            IEnumerable<CultureInfoDisplayItem> languages = new LanguageCollector().GetLanguages(LanguageCollector.LanguageNameDisplay.NativeNames, out selectedLanguageCount).Where(n => ProgramProperties.UI_Languages.Contains(n.CultureInfo.Name));

            String name = System.Windows.Forms.Application.CurrentCulture.Name;

            Func<CultureInfoDisplayItem, RadMenuItem> NewRadMenuItem = new Func<CultureInfoDisplayItem, RadMenuItem>(
                (cultureItem) =>
                {
                    RadMenuItem item = new RadMenuItem(cultureItem.DisplayName);
                    item.Image = GetFlag(cultureItem);
                    item.Tag = cultureItem.CultureInfo.Name;
                    item.Click += new EventHandler(
                        (sender, e) =>
                        {
                            // The Tag holds the culture name. Setting it on the language service
                            // raises CultureChanged, which this form handles.
                            CultureInfo c = new CultureInfo(((sender as RadMenuItem).Tag).ToString());
                            ApplicationServices.getSingletonService<ILanguageService>().Culture = c;
                            // Disables the chosen language and enables all others, so the active
                            // language cannot be picked again.
                            this.radDropDownButtonLanguage.DropDownMenu.Items.ToList().ForEach(n => n.Enabled = n != item);
                            this.radDropDownButtonLanguage.Image = GetImage32x32(item.Image);
                        }
                        );

                    return item;
                });
            languages.ToList().ForEach(n =>
            {
                var menuItem = NewRadMenuItem(n);
                this.radDropDownButtonLanguage.DropDownMenu.Items.Add(menuItem);
                // The entry for the current thread culture starts disabled, and its flag becomes
                // the button image.
                if (n.CultureInfo.Name.Equals(System.Threading.Thread.CurrentThread.CurrentCulture.Name))
                {
                    this.radDropDownButtonLanguage.Image = GetImage32x32(menuItem.Image);
                    menuItem.Enabled = false;
                }
            });
        }

        /// <summary>
        /// Centers an image on a blank 32×32 bitmap. A 32×24 flag lands at (0, 4); larger images
        /// get negative offsets and are clipped.
        /// </summary>
        private Image GetImage32x32(Image image)
        {
            Bitmap bitmap = new Bitmap(32, 32);
            Graphics graphics = Graphics.FromImage(bitmap);
            Point point = new Point((32 - image.Size.Width) / 2, (32 - image.Size.Height) / 2);
            graphics.DrawImage(image, new Rectangle(point, image.Size));
            return bitmap;
        }

        /// <summary>
        /// Maps a culture name to a 32×24 flag image; any other culture gets null.
        /// </summary>
        private Image GetFlag(CultureInfoDisplayItem cultureItem)
        {
            switch (cultureItem.CultureInfo.Name)
            {
                case "de-DE":
                    return Flags_32x24.GER;
                case "de-AT":
                    return Flags_32x24.A;
                case "de-CH":
                    return Flags_32x24.Swiss;
                case "en-GB":
                    return Flags_32x24.GBR;
                case "en-US":
                    return Flags_32x24.USA;
                case "pl-PL":
                    return Flags_32x24.PL;
                case "nl-NL":
                    return Flags_32x24.NL;
                case "cs-CZ":
                    return Flags_32x24.CSR;
                default:
                    return null;
            }
        }
        /// <summary>
        /// Rebuilds the theme menu. Each entry holds its theme name in Tag and starts checked if it
        /// is the active theme.
        /// </summary>
        private void InitThemesDropDownList()
        {
            Func<string, string, RadMenuItem> NewRadMenuItem = new Func<string, string, RadMenuItem>(
                (text, themeName) =>
                {
                    RadMenuItem item = new RadMenuItem(text);
                    item.Tag = themeName;
                    item.Click += new EventHandler(
                        (sender, e) =>
                        {
                            // Applies the theme, then unchecks all entries and checks only the
                            // clicked one, so exactly one entry stays checked.
                            this.SetThemeName(((sender as RadMenuItem).Tag).ToString());
                            this.radDropDownButtonTheme.DropDownMenu.Items.OfType<RadMenuItem>().ToList().ForEach(n => n.IsChecked = false);
                            (sender as RadMenuItem).IsChecked = true;
                        });

                    item.IsChecked = themeName == Telerik.WinControls.ThemeResolutionService.ApplicationThemeName;
                    return item;
                });

            this.radDropDownButtonTheme.DropDownMenu.Items.Clear();
            // "Default" is passed on as the theme name exactly as it stands.
            this.radDropDownButtonTheme.DropDownMenu.Items.Add(NewRadMenuItem("Default", "Default"));
            this.radDropDownButtonTheme.DropDownMenu.Items.Add(NewRadMenuItem("Office Black", this.office2010BlackTheme1.ThemeName));
            this.radDropDownButtonTheme.DropDownMenu.Items.Add(NewRadMenuItem("Office Blue", this.office2010BlueTheme1.ThemeName));
            this.radDropDownButtonTheme.DropDownMenu.Items.Add(NewRadMenuItem("Office Silver", this.office2010SilverTheme1.ThemeName));
            this.radDropDownButtonTheme.DropDownMenu.Items.Add
                (NewRadMenuItem("Windows 8", this.windows8Theme1.ThemeName));
            this.radDropDownButtonTheme.DropDownMenu.Items.Add
                (NewRadMenuItem("Dark", this.visualStudio2012DarkTheme1.ThemeName));
            this.radDropDownButtonTheme.DropDownMenu.Items.Add
                (NewRadMenuItem("Light", this.visualStudio2012LightTheme1.ThemeName));
            this.radDropDownButtonTheme.DropDownMenu.Items.Add
                (NewRadMenuItem("High Contrast Black", this.highContrastBlackTheme1.ThemeName));
        }

        /// <summary>
        /// One menu entry per docking-service view item; clicking it executes that item's command
        /// with a null parameter.
        /// </summary>
        private void InitViewsDropDownList()
        {
            Func<HIT.Windows.Docking.Controls.IMenuItem, RadMenuItem> NewRadMenuItem = new Func<HIT.Windows.Docking.Controls.IMenuItem, RadMenuItem>(
                (menuItem) =>
                {
                    RadMenuItem item = new RadMenuItem(menuItem.Header);
                    item.Click += (s, e) =>
                        {
                            menuItem.ClickCommand.Execute(null);
                        };
                    // CanExecute is asked once, when the menu is built, and is not checked again
                    // later.
                    item.Enabled = menuItem.ClickCommand.CanExecute(null);
                    return item;
                });

            this.radDropDownButtonElementView.DropDownMenu.Items.Clear();
            this.dockingService.ViewMenuItems.ToList()
                .ForEach(n =>
                    this.radDropDownButtonElementView.DropDownMenu.Items.Add(NewRadMenuItem(n)));
        }

        /// <summary>
        /// Builds the help split button: index, contents, separator, e-mail, web page, update,
        /// separator, about and log.
        /// </summary>
        private void InitHelpDropDownList()
        {
            Func<string, Action, Image, RadMenuItem> NewRadMenuItem = new Func<string, Action, Image, RadMenuItem>(
                (text, action, image) =>
                {
                    RadMenuItem item = new RadMenuItem(text);
                    item.Image = image;
                    if (action != null)
                        item.Click += new EventHandler((sender, e) => action());
                    return item;
                });

            // Builds "<startup path>\\Help\\<resource file name>", adding a backslash if the path
            // lacks one. It returns an empty string when the file is missing, and the index and
            // contents entries then do nothing.
            Func<string> GetHelpFile = new Func<string>(() =>
                {
                    var helpFile = System.Windows.Forms.Application.StartupPath.Trim();
                    if (helpFile[helpFile.Length - 1] != '\\')
                        helpFile = helpFile + "\\";
                    helpFile = helpFile + @"Help\" + Properties.Resources.HelpFile;
                    if (!System.IO.File.Exists(helpFile))
                        return String.Empty;
                    else
                        return helpFile;
                });

            this.radSplitButtonHelp.DropDownMenu.Items.Clear();
            this.radSplitButtonHelp.DropDownMenu.Items.Add(NewRadMenuItem(Properties.Resources.Help_Index,
                delegate()
                {
                    string helpFile = GetHelpFile();
                    if (helpFile.Length == 0) return;
                    Help.ShowHelp(this, helpFile, HelpNavigator.Index);
                }, Resources._109_AllAnnotations_Help_16x16_72));

            this.radSplitButtonHelp.DropDownMenu.Items.Add(NewRadMenuItem(Properties.Resources.Help_Content,
                delegate()
                {
                    string helpFile = GetHelpFile();
                    if (helpFile.Length == 0) return;
                    Help.ShowHelp(this, helpFile, HelpNavigator.TableOfContents);
                }, null));

            this.radSplitButtonHelp.DropDownMenu.Items.Add(new Telerik.WinControls.UI.RadMenuSeparatorItem());

            this.radSplitButtonHelp.DropDownMenu.Items.Add(NewRadMenuItem(Properties.Resources.EMail_Header,
                delegate()
                {
                    SellaVia.EMail.Start(Properties.Resources.EMail, System.Windows.Forms.Application.ProductName);
                }, Resources.mail));

            this.radSplitButtonHelp.DropDownMenu.Items.Add(NewRadMenuItem(Properties.Resources.Web_Header,
                delegate()
                {
                    Process.Start(Properties.Resources.WebSide);
                }, Resources.Web));

            this.radSplitButtonHelp.DropDownMenu.Items.Add(NewRadMenuItem(Properties.Resources.Update_Header,
                delegate()
                {
                    // The update dialog is given the entry assembly's version to compare against.
                    new Update.UpdateWindow().ShowDialog(Assembly.GetEntryAssembly().GetName().Version);
                }, null));

            this.radSplitButtonHelp.DropDownMenu.Items.Add(new Telerik.WinControls.UI.RadMenuSeparatorItem());

            this.radSplitButtonHelp.DropDownMenu.Items.Add(NewRadMenuItem(Properties.Resources.Info_Header,
                delegate()
                {
                    using (var about = new frmAbout()) about.ShowDialog();
                }, null));

            this.radSplitButtonHelp.DropDownMenu.Items.Add(NewRadMenuItem(Properties.Resources.Log_Header,
                delegate()
                {
                    // Opens the log viewer on "HIT.log".
                    new SellaVia.WPF.Controlls.LogDialog.LogDialog().DisplayRelative("HIT.log");
                }, null));

            // Items[1] is the contents entry, so clicking the button itself opens the table of
            // contents.
            this.radSplitButtonHelp.DefaultItem = this.radSplitButtonHelp.Items[1];
        }

        private void InitProjectDropDownList()
        {
            Func<string, Action, Image, RadMenuItem> NewRadMenuItem = new Func<string, Action, Image, RadMenuItem>(
                (text, action, image) =>
                {
                    RadMenuItem item = new RadMenuItem(text);
                    item.Image = image;
                    if (action != null)
                        item.Click += new EventHandler((sender, e) => action());
                    return item;
                });
        }

        /// <summary>
        /// Builds the layout split button with reset, older layout, load user layout and save user
        /// layout; all four call the docking service.
        /// </summary>
        private void InitLayoutDropDownList()
        {
            Func<string, Action, Image, RadMenuItem> NewRadMenuItem = new Func<string, Action, Image, RadMenuItem>(
                (text, action, image) =>
                {
                    RadMenuItem item = new RadMenuItem(text);
                    item.Image = image;
                    if (action != null)
                        item.Click += new EventHandler((sender, e) => action());
                    return item;
                });


            this.radSplitButtonElementDefaultLayout.DropDownMenu.Items.Clear();
            this.radSplitButtonElementDefaultLayout.DropDownMenu.Items.Add(
                NewRadMenuItem(Resources.Layout_Default,
                        new Action(() => 
                        { 
                            dockingService.ResetLayout();
                        }),
                        Resources.DefaultLayout_16x12));
            this.radSplitButtonElementDefaultLayout.DropDownMenu.Items.Add(
                NewRadMenuItem(Resources.OldLayout,
                        new Action(() =>
                        {
                            dockingService.OldLayout();
                        }),
                        Resources.OldLayout_16x12));
            this.radSplitButtonElementDefaultLayout.DropDownMenu.Items.Add(
                NewRadMenuItem(Resources.Layout_Load,
                        new Action(() =>
                        {
                            dockingService.LoadUserLayout();
                        }),
                        Resources.open));
            this.radSplitButtonElementDefaultLayout.DropDownMenu.Items.Add(
                NewRadMenuItem(Resources.Layout_Save,
                        new Action(() =>
                        {
                            dockingService.SaveUserLayout();
                        }),
                        Resources.saveHS));

            // The default layout entry becomes the split button's main action.
            this.radSplitButtonElementDefaultLayout.DefaultItem = this.radSplitButtonElementDefaultLayout.Items[0];
        }
        /// <summary>
        /// Each split button gets two entries: the current position, and all positions through the
        /// merged printing service.
        /// </summary>
        private void InitPrintAndPreViewDropDownList()
        {
            Func<string, Action, Image, RadMenuItem> NewRadMenuItem = new Func<string, Action, Image, RadMenuItem>(
                (text, action, image) =>
                {
                    RadMenuItem item = new RadMenuItem(text);
                    item.Image = image;
                    if (action != null)
                        item.Click += new EventHandler((sender, e) => action());
                    return item;
                });

            // Either service may be unregistered; every handler checks for null when clicked, so a
            // missing service makes that entry do nothing.
            var _Printing = ApplicationServices.GetInstance().GetService(typeof(IPrinting)) as IPrinting;
            var mergedPrintingService = ApplicationServices.GetInstance().GetService(typeof(IMergedPrintingService))
                as IMergedPrintingService;

            this.radSplitButtonElementPrint.Items.Clear();
            this.radSplitButtonElementPrint.DropDownMenu.Items.Add(NewRadMenuItem(this.radSplitButtonElementPrint.Text,
                new Action(() =>
                {
                    if (_Printing != null)
                        _Printing.Print(EPrintSubject.Complete);

                }), null));

            this.radSplitButtonElementPrint.DropDownMenu.Items.Add(NewRadMenuItem(string.Format("{0}: {1}", this.radSplitButtonElementPrint.Text, Resources.AllPositions),
                new Action(() =>
                {
                    // The Show flag is false for printing and true for the preview entry below.
                    if (mergedPrintingService != null)
                        mergedPrintingService.Show(false);

                }), null));

            this.radSplitButtonElementPrint.DefaultItem = this.radSplitButtonElementPrint.Items[0];

            this.radSplitButtonElementPreView.Items.Clear();
            this.radSplitButtonElementPreView.DropDownMenu.Items.Add(NewRadMenuItem(this.radSplitButtonElementPreView.Text,
                new Action(() =>
                {
                    if (_Printing != null)
                        _Printing.PreView(EPrintSubject.Complete);

                }), null));

            this.radSplitButtonElementPreView.DropDownMenu.Items.Add(NewRadMenuItem(string.Format("{0}: {1}", this.radSplitButtonElementPreView.Text, Resources.AllPositions),
                new Action(() =>
                {
                    if (mergedPrintingService != null)
                        mergedPrintingService.Show(true);

                }), null));

            this.radSplitButtonElementPreView.DefaultItem = this.radSplitButtonElementPreView.Items[0];
        }

        /// <summary>
        /// Wires the backstage, quick-access and ribbon buttons. Quick-access copies take their
        /// tooltips from the matching backstage or ribbon text.
        /// </summary>
        private void InitButtonEvents()
        {
            var _Printing = ApplicationServices.getSingletonService<IPrinting>();

            // Save and Save As close the backstage popup afterwards, like the other backstage file
            // actions.
            this.backstageButtonItem_Save.Click += delegate(object sender, EventArgs e)
            {
                loadSaveService.Save();
                this.radRibbonBar1.BackstageControl.HidePopup();
            };

            this.radButtonElement_QuickAccessSave.Click += delegate(object sender, EventArgs e)
            {
                loadSaveService.Save();
            };
            this.radButtonElement_QuickAccessSave.ToolTipText = this.backstageButtonItem_Save.Text;

            this.backstageButtonItem_SaveAs.Click += delegate(object sender, EventArgs e)
            {
                loadSaveService.SaveAs();
                this.radRibbonBar1.BackstageControl.HidePopup();
            };

            this.backstageButtonItem_Open.Click += delegate(object sender, EventArgs e)
            {
                loadSaveService.Load();
            };

            this.radButtonElement_QuickAccessLoad.Click += delegate(object sender, EventArgs e)
            {
                loadSaveService.Load();
            };
            this.radButtonElement_QuickAccessLoad.ToolTipText = this.backstageButtonItem_Open.Text;

            // New project: data, file name, Changed flag and title are reset only when
            // SecurityQuestion returns true. The backstage view closes either way.
            this.backstageButtonItem_New.Click += delegate(object sender, EventArgs e)
            {
                if (this.loadSaveService.SecurityQuestion())
                {
                    AppData.Clear();
                    this.loadSaveService.FileName = String.Empty;
                    this.AppData.Changed = false;
                    this.SetWindowTitle();
                }
                this.radRibbonBar1.BackstageControl.HidePopup();
            };

            this.backstageButtonItem_Close.Click += delegate(object sender, EventArgs e)
            {
                this.Close();
            };

            this.radButtonElement_QuickAccessPrint.Click += delegate(object sender, EventArgs e)
            {
                if (_Printing != null)
                    _Printing.Print(EPrintSubject.Complete);
            };
            // "&" marks a keyboard mnemonic in the button text and is removed for the tooltip.
            this.radButtonElement_QuickAccessPrint.ToolTipText = this.radSplitButtonElementPrint.Text.Replace("&", "");

            this.radButtonElement_QuickAccessPreView.Click += delegate(object sender, EventArgs e)
            {
                if (_Printing != null)
                    _Printing.PreView(EPrintSubject.Complete);
            };
            this.radButtonElement_QuickAccessPreView.ToolTipText = this.radSplitButtonElementPreView.Text;

            this.radButtonElementPagesettings.Click += delegate(object sender, EventArgs e)
            {
                if (_Printing != null)
                    _Printing.PageSettings();
            };

            this.radButtonElementPartsList.Click += delegate(object sender, EventArgs e)
            {
                ApplicationServices.getSingletonService<IPartsListManager>().Show();
            };

            this.radButtonElement_QuickAccessPartsList.Click += delegate(object sender, EventArgs e)
            {
                ApplicationServices.getSingletonService<IPartsListManager>().Show();
            };
            this.radButtonElement_QuickAccessPartsList.ToolTipText = this.radButtonElementPartsList.Text;

            // Opens one of two external pages, chosen by whether the current position's design
            // code is exactly "US HIT2".
            this.radButtonElementTenderSpecification.Click += delegate(object sender, EventArgs e)
            {
                if (((viewController.Model as HitPosition).GeneralStatements.DesignCode == "US HIT2"))
                {
                    System.Diagnostics.Process.Start("http://www.supplier.example/us/2532/documentation/?category=220");
                }
                else
                {
                    System.Diagnostics.Process.Start("http://www.ausschreiben.de/online/katalog/dalnono/dalnono.php");
                }
            };

            //Perssist as PNG,JPG,GIF,EMFPlus

                EventHandler ExportImageClick = delegate(object sender, EventArgs e)
                {
                    if (_Printing != null)
                    {
                        SaveFileDialog saveFileDialog = new SaveFileDialog();
                        saveFileDialog.Filter = "PNG files (*.png)|*.png|JPG files (*.jpg)|*.jpg|GIF files (*.gif)|*.gif|EMF files (*.emf)|*.emf";
                        if (saveFileDialog.ShowDialog() == DialogResult.OK)
                        _Printing.PrintImage(EPrintSubject.Complete, saveFileDialog.FileName);
                    }
                };
            this.radButtonElementPrintExport.Click += ExportImageClick;
            this.radButtonElement_QuickAccessPrintExport.Click += ExportImageClick;
            this.radButtonElement_QuickAccessPrintExport.ToolTipText = this.radButtonElementPrintExport.Text;

            // Sets the first visibility of the export button; plus-service events call it again
            // later.
            this.SetRadButtonElementPrintExportVisibility();

            // Project and Position act as an exclusive pair. The reset-then-set is queued with
            // BeginInvoke so it runs after the click's own toggle handling, leaving only the
            // clicked button on.
            this.radSplitButtonProject.Click += delegate(object sender, EventArgs e)
            {
                this.BeginInvoke(new MethodInvoker(() =>
                {
                    this.radSplitButtonProject.ToggleState = Telerik.WinControls.Enumerations.ToggleState.Off;
                    this.radButtonElementPosition.ToggleState = Telerik.WinControls.Enumerations.ToggleState.Off;
                    this.radSplitButtonProject.ToggleState = Telerik.WinControls.Enumerations.ToggleState.On;
                }));
                (dockingService.LayoutController.ProjectExplorer as SellaVia.Data.frmProjectExplorer).SetSelectedNode_Project();
            };
            // Position is the button that is checked at start-up.
            this.radButtonElementPosition.ToggleState = Telerik.WinControls.Enumerations.ToggleState.On;
            this.radButtonElementPosition.Click += delegate(object sender, EventArgs e)
            {
                this.BeginInvoke(new MethodInvoker(() =>
                {
                    this.radSplitButtonProject.ToggleState = Telerik.WinControls.Enumerations.ToggleState.Off;
                    this.radButtonElementPosition.ToggleState = Telerik.WinControls.Enumerations.ToggleState.Off;
                    this.radButtonElementPosition.ToggleState = Telerik.WinControls.Enumerations.ToggleState.On;
                }));
                (dockingService.LayoutController.ProjectExplorer as SellaVia.Data.frmProjectExplorer).SetSelectedNode_Position();
            };

            // Keeps the pair in line when the selection changes elsewhere: Project is checked for
            // a StructureProject, and Position for any other element.
            AppData.SelectedElementTypeChanged += delegate(object s, EventArgs e)
            {
                if (AppData.SelectedElement is SellaVia.Data.StructureProject)
                {
                    this.radButtonElementPosition.IsChecked = false;
                    this.radSplitButtonProject.IsChecked = true;
                }
                else
                {
                    this.radSplitButtonProject.IsChecked = false;
                    this.radButtonElementPosition.IsChecked = true;
                }

            };

            this.radButtonElementRegistration.Click += delegate(object sender, EventArgs e)
            {
                using (SellaVia.SoftRegAuto.frmRegistration registration = new SellaVia.SoftRegAuto.frmRegistration(SRFactory.SoftReg(), false, false, true, false, String.Empty))
                    registration.ShowDialog();
            };

            this.radButtonElementOptions.Click += delegate(object o, EventArgs e)
            {
                ApplicationServices.getSingletonService<IOptionsService>().ShowDialog();
            };

            // Activates the DXF graphic plug-in only when InitPlugInsDropDownList found one.
            this.radButtonElementDXFGraphic.Click += delegate(object o, EventArgs e)
            {
                if (dxfGraphicPlugIn != null)
                {
                    dxfGraphicPlugIn.PlugIn.Activate((IApplicationServices)ApplicationServices.GetInstance());
                }
            };

            // Asks a new graphic container for its DxfExportController and exports through it.
            radButtonElementDxfExport.Click += delegate(object o, EventArgs e)
                {
                    var controller = ApplicationServices.getSingletonService<GraphicService>().GetNewGraphicContainer().GetService(typeof(DxfExportController)) as DxfExportController;
                    controller.Export();
                };

            // The PSI button is hidden, but it still gets a handler.
            this.radButtonPSIValues.Visibility = ElementVisibility.Collapsed;
            this.radButtonPSIValues.Click += delegate(object o, EventArgs e)
            {
                // Charts PSI values for three fixed element names, one spline series each. Each
                // key/value pair of a dictionary becomes an (x, y) point.
                using (HIT.ChartControl.ChartControl ctrl = new HIT.ChartControl.ChartControl("Ψ Values", "Dicke der Fassadendämmung t1 [mm]", "Ψ [W/(mK)]"))
                {
                    StrictNameHitDataElementFactory factory = new StrictNameHitDataElementFactory();

                    string WS1 = "HIT-SP MVX-0805-16-100-35";
                    var element = factory.GetElement(WS1) as IHit2DataElement;

                    string WS2 = "HIT-SP MVX-0905-16-100-35";
                    var element2 = factory.GetElement(WS2) as IHit2DataElement;

                    string WS3 = "HIT-SP MVX-0508-16-100-35";
                    var element3 = factory.GetElement(WS3) as IHit2DataElement;

                    var psiService = ApplicationServices.getSingletonService<IPsiValuesService>();

                    var psiValues = psiService.GetPSIValues(element);
                    var points = new List<PointD>();
                    foreach (var v in psiValues)
                    {
                        points.Add(new PointD(v.Key, v.Value));
                    }
                    ctrl.AddChartSeries(points, WS1, Color.Blue, "Spline");

                    psiValues = psiService.GetPSIValues(element2);
                    points = new List<PointD>();
                    foreach (var v in psiValues)
                    {
                        points.Add(new PointD(v.Key, v.Value));
                    }
                    ctrl.AddChartSeries(points, WS2, Color.Green, "Spline");

                    psiValues = psiService.GetPSIValues(element3);
                    points = new List<PointD>();
                    foreach (var v in psiValues)
                    {
                        points.Add(new PointD(v.Key, v.Value));
                    }
                    ctrl.AddChartSeries(points, WS3, Color.Gray, "Spline");

                    ctrl.ShowDialog();
                }
            };

            this.radButtonElementCalculation.Click += new EventHandler(OnCalculationClicked);

            this.radButtonElementClearResults.Click += delegate(object o, EventArgs e)
                {
                    this.calculation.Clear();
                };

            radButtonElementApplyPosition.Click += (sender, e) =>
                {
                    ApplicationCommands.ApplyPositionCommand.Execute();
                };
            this.radButtonElementPartCommunity.Click += delegate
            {
                var communityService = ApplicationServices.getSingletonService<IPartCommunityService>();
                communityService.Show();
            };

            // Writes the toggle's checked state straight into the current position's
            // With2ndBearingway.
            this.radToggleButton2ndBearingway.CheckStateChanged += (s, e) =>
                {
                    var pos = this.viewController.Model as HitPosition;

                    pos.GeneralStatements.With2ndBearingway = this.radToggleButton2ndBearingway.CheckState == System.Windows.Forms.CheckState.Checked;
                };
        }

        /// <summary>
        /// Shows the slab-linear, main-linear and line-load unit symbols in a status label,
        /// refreshes them when units change, and opens the measurement dialog on a left or right
        /// click.
        /// </summary>
        private void InitContextMenu()
        {

            IHitMeasurementService appMeasureUnit = ApplicationServices.getSingletonService<IMeasureUnitService>() as IHitMeasurementService;

            if (appMeasureUnit != null)
            {
                appMeasureUnit.MeasureUnitChanged += (sender, e) =>
                    {
                        this.radLabelElementMainLinearUnit.Text = string.Format("{0}  {1}   {2}",
                            ((SellaVia.Measurement.MeasurementUnit)appMeasureUnit.SlabLinearUnit).Symbol,
                            ((SellaVia.Measurement.MeasurementUnit)appMeasureUnit.MainLinearUnit).Symbol,
                            ((SellaVia.Measurement.MeasurementUnit)appMeasureUnit.LineloadUnit).Symbol);
                    };
            }

            this.radLabelElementMainLinearUnit.Text = string.Format("{0}  {1}  {2}", 
                ((SellaVia.Measurement.MeasurementUnit)appMeasureUnit.SlabLinearUnit).Symbol,
                (((SellaVia.Measurement.MeasurementUnit)appMeasureUnit.MainLinearUnit).Symbol),
                ((SellaVia.Measurement.MeasurementUnit)appMeasureUnit.LineloadUnit).Symbol);
            this.radLabelElementMainLinearUnit.MouseDown += new MouseEventHandler((sender, e) =>
                {
                    if (e.Button == System.Windows.Forms.MouseButtons.Left || e.Button == System.Windows.Forms.MouseButtons.Right)
                        ApplicationServices.getSingletonService<IOptionsService>().ShowMeasurementDialog();
                });
        }

        /// <summary>
        /// One handler serves every toggle in the system group; each Tag is a geometry case ID
        /// string.
        /// </summary>
        private void InitCaseToggleButtons()
        {
            EventHandler clickEvent = (sender, e) =>
                {
                    var btn = (sender as RadToggleButtonElement);

                    var Pos = this.viewController.Model as HitPosition;

                    // The service is updated at once; the model is compared on the message loop
                    // after the click has finished.
                    geometryCaseService.SetGeometryCaseAsString(btn.Tag.ToString());
                    this.BeginInvoke(new MethodInvoker(() =>
                    {
                        // A new case is written into the model. Clicking the case that is already
                        // active only flipped that toggle off, so the buttons are resynced to turn
                        // it back on.
                        if (Pos.Geometry.GeometryCase != geometryCaseService.GeometryCase.ID)
                        {
                            Pos.Geometry.GeometryCase = geometryCaseService.GeometryCase.ID;
                        }
                        else
                        {
                            this.SetCaseToggleButtonsState();
                        }
                    }));
                };
            this.radRibbonBarGroupSystem.Items.OfType<RadToggleButtonElement>().ToList().ForEach(n => n.Click += clickEvent);
        }

        /// <summary>
        /// Tags HP and SP with their EInsulatingWidth values. The handler writes the width only
        /// when it changes and always resyncs, which undoes a click on the already active button.
        /// </summary>
        private void InitInsulatingWidthToggleButtons()
        {
            EventHandler clickEvent = (sender, e) =>
                {
                    var btn = (sender as RadToggleButtonElement);

                    var Pos = this.viewController.Model as HitPosition;

                    this.BeginInvoke(new MethodInvoker(() =>
                    {
                        EInsulatingWidth value = (EInsulatingWidth)btn.Tag;
                        if (Pos.GeneralStatements.InsulatingWidth != value)
                        {
                            Pos.GeneralStatements.InsulatingWidth = value;
                        }
                        this.SetInsulatingWidthToggleButtonsState();
                    }));
                };

            this.radToggleButtonElementHP.Tag = EInsulatingWidth.HP;
            this.radToggleButtonElementSP.Tag = EInsulatingWidth.SP;
            this.radRibbonBarGroupInsulatingWidth.Items.OfType<RadToggleButtonElement>().ToList().ForEach(n => n.Click += clickEvent);
        }

        /// <summary>
        /// A Tag of "Steel" selects "Case1_3"; any other Tag ("Concrete") selects "Case2". The case
        /// is set on both the service and the model, then the balcony buttons are resynced.
        /// </summary>
        private void InitBalconyToggleButtons()
        {
            EventHandler clickEvent = (sender, e) =>
            {
                var btn = (sender as RadToggleButtonElement);

                var Pos = this.viewController.Model as HitPosition;
                
                this.BeginInvoke(new MethodInvoker(() =>
                    {
                        if ((string)btn.Tag != "Steel")
                        {
                            geometryCaseService.SetGeometryCaseAsString("Case2");
                            Pos.Geometry.GeometryCase = "Case2";
                        }
                        else
                        {
                            geometryCaseService.SetGeometryCaseAsString("Case1_3");
                            Pos.Geometry.GeometryCase = "Case1_3";
                        }
                        this.SetBalconyToggleButtonsState();
                    }));
            };

            this.radToggleButtonElementConcrete.Tag = "Concrete";
            this.radToggleButtonElementSteel.Tag = "Steel";
            this.radRibbonBarGroupBalcony.Items.OfType<RadToggleButtonElement>().ToList().ForEach(n => n.Click += clickEvent);
        }

        /// <summary>
        /// Output buttons follow the calculation's state: disabled after Cleared, shown busy after
        /// Started, and enabled again with progress reset after Calculated.
        /// </summary>
        private void InitCalculation()
        {
            calculation = ApplicationServices.getSingletonService<ICalculation>();
            if (calculation != null)
            {
                calculation.Cleared += (sender, e) =>
                    {
                        this.radSplitButtonElementPrint.Enabled = false;
                        this.radSplitButtonElementPreView.Enabled = false;

                        this.radButtonElement_QuickAccessPreView.Enabled = false;
                        this.radButtonElement_QuickAccessPrint.Enabled = false;
                        this.radButtonElement_QuickAccessPrintExport.Enabled = false;

                        this.radButtonElementPrintExport.Enabled = false;
                        this.radButtonElementClearResults.Enabled = false;
                        this.radButtonElementDxfExport.Enabled = false;
                    };

                calculation.Started += (sender, e) =>
                    {
                        this.Cursor = Cursors.WaitCursor;
                        this.radProgressBarElementCalculation.Visibility = Telerik.WinControls.ElementVisibility.Visible;
                    };

                calculation.Calculated += (sender, e) =>
                    {
                        this.Cursor = Cursors.Default;
                        this.radProgressBarElementCalculation.Visibility = Telerik.WinControls.ElementVisibility.Hidden;
                        this.radProgressBarElementCalculation.Value1 = 0;

                        var argsItem = viewController.Model;

                        // Switches the view controller's work place to "Calculated" once results
                        // exist.
                        this.viewController.WorkPlace = "Calculated";

                        this.radSplitButtonElementPrint.Enabled = true;
                        this.radSplitButtonElementPreView.Enabled = true;

                        this.radButtonElement_QuickAccessPreView.Enabled = true;
                        this.radButtonElement_QuickAccessPrint.Enabled = true;
                        this.radButtonElement_QuickAccessPrintExport.Enabled = true;

                        this.radButtonElementPrintExport.Enabled = true;
                        this.radButtonElementClearResults.Enabled = true;
                        this.radButtonElementDxfExport.Enabled = true;
                    };

                calculation.ProgressChanged += (sender, e) =>
                    {
                        // Procent is truncated to int, for example 42.7 becomes 42.
                        this.radProgressBarElementCalculation.Value1 = (int)e.Procent;
                    };
            }
        }

        /// <summary>
        /// Calculation is blocked only while validation Status is Error; other states keep it
        /// enabled.
        /// </summary>
        private void InitValidation()
        {
            this.validatingController = ApplicationServices.getSingletonService<IValidatingController>();
            if (this.validatingController != null)
            {
                this.validatingController.MessageListChanged += (sender, e) =>
                    {
                        this.radButtonElementCalculation.Enabled = (!(this.validatingController.Status == Status.Error));
                    };
            }
        }

        /// <summary>
        /// Reads the configured plug-ins and builds their menu. A click activates one; an exception
        /// during activation is logged as a trace entry with the current position's data XML and is
        /// not passed on.
        /// </summary>
        private void InitPlugInsDropDownList()
        {
            Func<string, PlugInProxy, RadMenuItem> NewRadMenuItem = new Func<string, PlugInProxy, RadMenuItem>(
                (text, plugIn) =>
                {
                    RadMenuItem item = new RadMenuItem(text);
                    item.Image = plugIn.Image;
                    item.Tag = plugIn;
                    item.Click += new EventHandler((sender, e) =>
                        {
                            try
                            {
                                (item.Tag as PlugInProxy).PlugIn.Activate(ApplicationServices.getSingletonService<IApplicationServices>());
                            }
                            catch (Exception ex)
                            {
                                var dataService = ApplicationServices.getSingletonService<SellaVia.Services.IDataElementService>();
                                var position = this.viewController.Model as HitPosition;

                                LogWriter.Write(ELogType.Trace, ex, dataService.Root.GetDataXML(position));
                            }
                        });
                    return item;
                });

            this.plugIns = ConfigurationManager.GetSection("PlugIns") as List<PlugInProxy>;
            // Without a plug-in section the menu stays as designed and dxfGraphicPlugIn stays
            // null.
            if (plugIns == null) return;

            this.radDropDownButtonElementPlugIns.DropDownMenu.Items.Clear();
            // With fewer than three plug-ins the menu is collapsed and stays empty; the DXF lookup
            // below still runs.
            if (this.plugIns.Count < 3)
                this.radDropDownButtonElementPlugIns.Visibility = Telerik.WinControls.ElementVisibility.Collapsed;
            else
                this.plugIns.ForEach(n => this.radDropDownButtonElementPlugIns.DropDownMenu.Items.Add(NewRadMenuItem(n.Name, n)));

            this.dxfGraphicPlugIn =
            this.plugIns.Where(n => n.PlugIn.ToString().Contains("DXFElementGraphic")).LastOrDefault();
        }

        /// <summary>
        /// Draws the localized "File" text into a bitmap 2 pixels larger than its measured size and
        /// uses it as the start button image. It is called after theme changes and after culture
        /// changes.
        /// </summary>
        private void InitStartButtonImage()
        {
            Graphics g = this.CreateGraphics();
            SizeF size = g.MeasureString(Properties.Resources.File, this.Font);
            g.Dispose();

            Image image = new Bitmap((int)size.Width + 2, (int)size.Height + 2);
            Graphics graphics = Graphics.FromImage(image);

            Brush myBrush;

            // Every theme listed in the theme menu except "Default" gets white text; any other
            // theme gets a fixed RGB color.
            if (Telerik.WinControls.ThemeResolutionService.ApplicationThemeName.Equals(office2010BlackTheme1.ThemeName)
              || Telerik.WinControls.ThemeResolutionService.ApplicationThemeName.Equals(office2010BlueTheme1.ThemeName)
              || Telerik.WinControls.ThemeResolutionService.ApplicationThemeName.Equals(office2010SilverTheme1.ThemeName)
              || Telerik.WinControls.ThemeResolutionService.ApplicationThemeName.Equals(windows8Theme1.ThemeName)
              || Telerik.WinControls.ThemeResolutionService.ApplicationThemeName.Equals(visualStudio2012DarkTheme1.ThemeName)
              || Telerik.WinControls.ThemeResolutionService.ApplicationThemeName.Equals(visualStudio2012LightTheme1.ThemeName)
              || Telerik.WinControls.ThemeResolutionService.ApplicationThemeName.Equals(highContrastBlackTheme1.ThemeName))
            {
                myBrush = new SolidBrush(System.Drawing.Color.White);
            }
            else
            {
                myBrush = new SolidBrush(System.Drawing.Color.FromArgb(21, 66, 139));
            }

            graphics.DrawString(Properties.Resources.File, this.Font, myBrush, new PointF(0, 1));
            this.radRibbonBar1.StartButtonImage = image;
            graphics.Dispose();
            myBrush.Dispose();

        }

        /// <summary>
        /// Focuses the first open frmInput before running the calculation command.
        /// </summary>
        private void OnCalculationClicked(object sender, EventArgs e)
        {
            Application.OpenForms.OfType<frmInput>().FirstOrDefault().Focus();
            ApplicationCommands.CalculationCommand.Execute();
        }

        /// <summary>
        /// Brings the ribbon in line with a new design code: the label, the drop-down image and
        /// text copied from the matching menu entry, the insulating-width and balcony buttons, the
        /// second bearing way and the steel/Case1_3 limits.
        /// </summary>
        private void DesignCodeChanged()
        {
            this.radLabelElementDesignCode.Text = this.designCodeService.Code.ToString();

            var item = this.radDropDownButtonElementDesignCode.DropDownMenu.Items.OfType<RadMenuItem>()
                .Where(n => n.Tag.ToString().Equals(this.designCodeService.Code.ID)).FirstOrDefault();

            if (item != null)
            {
                this.radDropDownButtonElementDesignCode.Image = item.Image;
                this.radDropDownButtonElementDesignCode.Text = item.Text;
            }

            this.SetInsulatingWidthToggleButtonsState();
            this.SetBalconyToggleButtonsState();

            var Pos = this.viewController.Model as HitPosition;

            // The second-bearingway toggle is visible only for "NL HIT2" while steel is not
            // checked; its check state always comes from the model.
            this.radToggleButton2ndBearingway.Visibility = this.designCodeService.Code.ID == "NL HIT2" && !this.radToggleButtonElementSteel.IsChecked ? Telerik.WinControls.ElementVisibility.Visible : Telerik.WinControls.ElementVisibility.Collapsed;
            this.radToggleButton2ndBearingway.CheckState = Pos.GeneralStatements.With2ndBearingway ? System.Windows.Forms.CheckState.Checked : System.Windows.Forms.CheckState.Unchecked;

            // "US HIT2" hides both the steel toggle and the Case1_3 button.
            this.radToggleButtonElementSteel.Visibility = Pos.GeneralStatements.DesignCode == "US HIT2" ? ElementVisibility.Collapsed : ElementVisibility.Visible;
            if (Pos.GeneralStatements.DesignCode == "US HIT2")
            {
                this.radToggleButtonCase1_3.Visibility = Telerik.WinControls.ElementVisibility.Collapsed;
            }
            // A position left in Case1_3 with its button hidden is moved to Case2. For example,
            // switching to "US HIT2" while in Case1_3 forces Case2.
            if (Pos.Geometry.GeometryCase == "Case1_3")
            {
                if (this.radToggleButtonCase1_3.Visibility == Telerik.WinControls.ElementVisibility.Collapsed)
                {
                    string str = "Case2";
                    geometryCaseService.SetGeometryCaseAsString(str);
                    Pos.Geometry.GeometryCase = str;
                }
            }
        }

        /// <summary>
        /// Called only after DesignCodeChanged, so the balcony toggles it reads are already up to
        /// date.
        /// </summary>
        private void GeometryCaseChanged()
        {
            this.SetCaseToggleButtonsState();
        }

        /// <summary>
        /// Settings are saved only in Normal program mode. Bounds are stored only while the window
        /// is Normal, so maximized or minimized sizes never replace them.
        /// </summary>
        private void SaveSettings()
        {
            if (ProgramProperties.ProgramMode != EProgramMode.Normal) return;

            if (this.WindowState == FormWindowState.Normal)
            {
                SellaVia.Setting.SetValue("MainForm", "Left", this.Left.ToString());
                SellaVia.Setting.SetValue("MainForm", "Top", this.Top.ToString());
                SellaVia.Setting.SetValue("MainForm", "Height", this.Height.ToString());
                SellaVia.Setting.SetValue("MainForm", "Width", this.Width.ToString());
            }
            // Values are stored as strings; InitSettings reads them back as typed values.
            SellaVia.Setting.SetValue("MainForm", "RibbonBarExpanded", this.radRibbonBar1.Expanded.ToString());
            SellaVia.Setting.SetValue("Options", "Theme", Telerik.WinControls.ThemeResolutionService.ApplicationThemeName);
            SellaVia.Setting.SetValue("Options", "FormWindowState", this.WindowState.ToString());

            this.radRibbonBar1.QuickAccessToolBar.Items.OfType<RadButtonElement>()
                .ToList().ForEach(n => SellaVia.Setting.SetValue("QuickAccess", n.Name, n.Visibility.ToString()));

            SellaVia.Setting.SetValue("QuickAccess", "QuickAccessToolBarPosition", this.radRibbonBar1.QuickAccessToolbarBelowRibbon.ToString());
            // Nothing is written until Save is called.
            SellaVia.Setting.Save();
        }

        #endregion // Private Methods

        #region Implementation of IView
        /// <summary>
        /// The whole model ("IModel") or the case named "Geomentry.GeometryCase" triggers both
        /// resyncs in order; a design-code change triggers only DesignCodeChanged. Names are
        /// matched exactly as written, and any other property is ignored apart from the trace line.
        /// </summary>
        public void ModelPropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            switch (e.PropertyName)
            {
                case "GeneralStatements.DesignCode":
                    this.DesignCodeChanged();
                    break;
                case "Geomentry.GeometryCase":
                case "IModel":
                    this.DesignCodeChanged();
                    this.GeometryCaseChanged();
                    break;
                default:
                    break;
            }
            Trace.WriteLineIf(this.TSW.TraceInfo, e.PropertyName, "ModelPropertyChanged");
        }
        #endregion
        /// <summary>
        /// Kept so that CultureChanged stays subscribed to this service.
        /// </summary>
        private ILanguageService m_LanguageService = null;

        /// <summary>
        /// Reloads every text from this form's own localized resources under "&lt;control
        /// name&gt;.Text". The design-code drop-down is skipped because it shows the current code
        /// set by DesignCodeChanged.
        /// </summary>
        private void CultureChanged(object sender, EventArgs e)
        {
            var resManager = new System.ComponentModel.ComponentResourceManager(this.GetType());

            Action<BackstageButtonItem> SetTabPageButtonsByResources = button =>
                        {
                            var resourceName = button.Name + ".Text";
                            string txt = resManager.GetString(resourceName);
                            button.Text = txt;
                        };

            Action<RibbonTab> SetTabPagesByResources = tab =>
            {
                var resourceName = tab.Name + ".Text";
                var txt = resManager.GetString(resourceName);
                tab.Text = txt;

                Action<RadRibbonBarGroup> SetTabItemsTabByResources = n =>
                    {
                        resourceName = n.Name + ".Text";
                        txt = resManager.GetString(resourceName);
                        n.Text = txt;

                        Action<RadItem> SetItemTabByResources = m =>
                            {
                                resourceName = m.Name + ".Text";
                                txt = resManager.GetString(resourceName);
                                m.Text = txt;
                            };

                        n.Items.OfType<RadItem>().Where(k => k != this.radDropDownButtonElementDesignCode).ToList().ForEach(SetItemTabByResources);
                    };

                tab.Items.OfType<RadRibbonBarGroup>().ToList().ForEach(SetTabItemsTabByResources);
            };
            
            this.radRibbonBarBackstageView1.Items.OfType<RadItem>().ToList().ForEach(button => { button.Text = resManager.GetString(button.Name + ".Text"); });
            // The start button image holds localized text, so it is redrawn.
            this.InitStartButtonImage();

            SetTabPagesByResources.Invoke(this.ribbonTab1);
            SetTabPagesByResources.Invoke(this.ribbonTab2);

            // Quick-access items use their AccessibleDescription resource for both text and
            // tooltip.
            this.radRibbonBar1.QuickAccessToolBarItems.ToList().ForEach(n =>
                {
                    n.AccessibleDescription = resManager.GetString(n.Name + ".AccessibleDescription");
                    n.Text = n.AccessibleDescription;
                    n.ToolTipText = n.AccessibleDescription;
                });

            this.radRibbonBar1.LocalizationSettings.ShowQuickAccessMenuBelowItemText = Resources.ShowBelowTheRibbon;
            this.radRibbonBar1.LocalizationSettings.MinimizeRibbonItemText = Resources.MinimizeTheRibbon;
            this.radRibbonBar1.LocalizationSettings.ShowQuickAccessMenuAboveItemText = Resources.ShowAboveTheRibbon;
            this.radRibbonBar1.LocalizationSettings.MaximizeRibbonItemText = Resources.MaximizeTheRibbon;
        }

        /// <summary>
        /// The ribbon export button is visible unless the display is high DPI with no active plus
        /// version and the option does not allow it. For example, 144 DPI, no plus and the option
        /// false gives Collapsed.
        /// </summary>
        private void SetRadButtonElementPrintExportVisibility()
        {
            this.radButtonElementPrintExport.Visibility = (!this.isHighDPI || (this.plusService != null && this.plusService.Enabled) || ApplicationServices.GetInstance().GetService<IOptionsService>().PrintexportAllowedWhenHighDPI.Value) ?
                ElementVisibility.Visible : ElementVisibility.Collapsed;
        }

        #region Fields

        /// <summary>
        /// Set once in InitSettings and read by SetRadButtonElementPrintExportVisibility.
        /// </summary>
        private bool isHighDPI;

        #endregion
    }
}
