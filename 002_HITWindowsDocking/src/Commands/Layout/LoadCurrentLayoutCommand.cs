/*
 * Restores the layout from the file the config path provider names, then refills the loaded
 * windows with the controller's live controls and sets panel headers. The SetContentCommand is
 * built once in the constructor and reused by both CanExecute and Execute.
 */
using SellaVia.Common;
using HIT.Windows.Docking.Config;
using HIT.Windows.Docking.Controllers;
using System;
using System.IO;
using Telerik.WinControls.UI.Docking;

namespace HIT.Windows.Docking.Commands.Layout
{
    internal class LoadCurrentLayoutCommand : AbstractLayoutCommand
    {
        private readonly IConfigFilePathProvider m_configFilePathProvider;

        private readonly AbstractCommand<RadDock> m_setContentCommand;

        public LoadCurrentLayoutCommand(LayoutController layoutController, IConfigFilePathProvider configFilePathProvider)
            : base(layoutController)
        {
            if (configFilePathProvider == null) {
                throw new ArgumentNullException("configFilePathProvider");
            }

            m_configFilePathProvider = configFilePathProvider;

            m_setContentCommand = new SetContentCommand(m_layoutController);
        }

        public override bool CanExecute(RadDock parameter)
        {
            // It is executable only for a non-null dock, with the file present at the configured
            // path and the content command accepting the dock.
            return parameter != null && File.Exists(m_configFilePathProvider.ConfigFilePath) &&
                m_setContentCommand.CanExecute(parameter);
        }

        public override void Execute(RadDock parameter)
        {
            if (parameter == null) {
                throw new ArgumentNullException("parameter");
            }

            // Execute does not check that the file exists, so callers must consult CanExecute
            // first.
            parameter.LoadFromXml(m_configFilePathProvider.ConfigFilePath);

            // Content is set after loading, because the refill finds windows by the names the XML
            // recreated.
            m_setContentCommand.Execute(parameter);

            var headerCommand = new SetDockPanelHeaderCommand();
            if (headerCommand.CanExecute(parameter))
                headerCommand.Execute(parameter);

        }
    }
}
