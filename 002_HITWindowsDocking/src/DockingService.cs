using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using SellaVia.Common;
using HIT.Contract;
using HIT.Services;
using HIT.Windows.Docking.Commands;
using HIT.Windows.Docking.Commands.Layout;
using HIT.Windows.Docking.Config;
using HIT.Windows.Docking.Controllers;
using HIT.Windows.Docking.Controls;
using Telerik.WinControls.UI.Docking;

namespace HIT.Windows.Docking
{
    /// <summary>
    /// The dock of the main window: lays out its panels, fills them with the layout controller's
    /// forms, and keeps the layout between sessions in the layout file.
    /// </summary>
    public class DockingService : IDockingService
    {
        private RadDock m_dock;

        private readonly List<Controllers.IController> m_imageControllers = new List<Controllers.IController>();

        string IService.Name { get { return "Docking"; } }

        public LayoutController LayoutController { get; private set; }

        /// <summary>
        /// Assigning the dock creates the docked forms (once) and loads the saved layout, or the
        /// built-in one when there is none or the program starts without layout.
        /// </summary>
        public RadDock Dock
        {
            get { return m_dock; }
            set
            {
                m_dock = value;
                if (LayoutController == null) LayoutController = new LayoutController();

                var load = new LoadLayoutCommand(m_dock) { SetContentCommand = new SetContentCommand(LayoutController) };
                var layoutFile = layoutFileProvider();
                if (load.CanExecute(layoutFile))
                    load.Execute(layoutFile);
                else
                    load.Execute(ProgramProperties.ProgramMode == EProgramMode.MBControlled
                        ? (ILayoutStreamProvider)new MbLayoutResourceStreamProvider() : new DefaultLayoutResourceStreamProvider());
                startImageControllers();
            }
        }

        /// <summary>
        /// One entry per docked form that exists, captioned like its panel.
        /// </summary>
        public IEnumerable<IMenuItem> ViewMenuItems
        {
            get
            {
                return new ShowControlCommandProvider(m_dock, LayoutController).Commands
                    .Where(c => c.Control != null)
                    .Select(c => (IMenuItem)new MenuItem(header(c.Control), c))
                    .ToList();
            }
        }

        public bool IsPaneVisible(string name)
        {
            var window = m_dock == null ? null : m_dock.GetWindow<DockWindow>(name);
            return window != null && window.DockState != DockState.Hidden;
        }

        public void ResetLayout() { run(new CreateNewLayoutCommand(LayoutController)); }

        public void OldLayout() { run(new LoadOldLayoutCommand(LayoutController)); }

        public void LoadUserLayout() { run(new LoadUserLayoutCommand(LayoutController)); }

        public void SaveUserLayout() { run(new SaveUserLayoutCommand()); }

        /// <summary>
        /// Writes the current layout to the layout file, which the next start loads.
        /// </summary>
        public void SaveState()
        {
            if (m_dock == null) return;
            string path = layoutFileProvider().ConfigFilePath;
            Directory.CreateDirectory(Path.GetDirectoryName(path));
            m_dock.SaveToXml(path);
        }

        private void run(AbstractCommand<RadDock> command)
        {
            if (!command.CanExecute(m_dock)) return;
            command.Execute(m_dock);
            startImageControllers();
        }

        /// <summary>
        /// Member balcony mode keeps its own layout file; a terminal server (Dalnono_config.cfg
        /// beside the program) keeps it in the configured user folder.
        /// </summary>
        private static IConfigFilePathProvider layoutFileProvider()
        {
            if (ProgramProperties.ProgramMode == EProgramMode.MBControlled) return new MbLayoutFileProvider();
            string exeDir = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            if (File.Exists(Path.Combine(exeDir, "Dalnono_config.cfg"))) return new CitrixLayoutFileProvider();
            return new LocalAppDataConfigFileProvider();
        }

        private string header(System.Windows.Forms.Control control)
        {
            var window = m_dock.DockWindows.FirstOrDefault(w => w.Contains(control));
            return window != null ? window.Text : control.Text;
        }

        /// <summary>
        /// A layout brings new panels, so the status icons are attached again after each one.
        /// </summary>
        private void startImageControllers()
        {
            m_imageControllers.ForEach(c => c.Stop());
            m_imageControllers.Clear();

            var validation = ApplicationServices.getSingletonService<IValidatingController>();
            var calculation = ApplicationServices.getSingletonService<ICalculation>();
            var validationWindow = m_dock.GetWindow<DockWindow>("VALIDATION");
            var resultsWindow = m_dock.GetWindow<DockWindow>("RESULTS");
            if (validation != null && validationWindow != null)
                m_imageControllers.Add(new ValidationImageController(validation, validationWindow));
            if (validation != null && calculation != null && resultsWindow != null)
                m_imageControllers.Add(new ResultImageController(calculation, validation, resultsWindow));
            m_imageControllers.ForEach(c => c.Start());
        }
    }

    public class DockingServiceFactory : IServiceFactory
    {
        public IService CreateService()
        {
            return new DockingService();
        }
    }
}
