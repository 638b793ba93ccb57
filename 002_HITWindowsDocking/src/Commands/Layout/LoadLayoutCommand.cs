/*
 * Loads a saved layout into one fixed RadDock from three kinds of source: a config file path, a
 * stream provider or a raw stream. The untyped ICommand members dispatch on the parameter's
 * runtime type. They test IConfigFilePathProvider first, then ILayoutStreamProvider, then Stream,
 * and mirror the typed overloads. After any load, setRadDockContent refills the windows through
 * the optional SetContentCommand and sets panel headers. Assigning SetContentCommand raises
 * CanExecuteChanged.
 */
using SellaVia.Common;
using HIT.Windows.Docking.Config;
using System;
using System.IO;
using Telerik.WinControls.UI.Docking;

namespace HIT.Windows.Docking.Commands.Layout
{
    internal class LoadLayoutCommand : ICommand
    {
        /// <summary>
        /// This command is optional. When it is null, layouts still load, but no controls are
        /// placed into the windows.
        /// </summary>
        private AbstractCommand<RadDock> m_setContentCommand;

        public AbstractCommand<RadDock> SetContentCommand
        {
            get { return m_setContentCommand; }
            // The event is raised on every assignment, even when the same command is assigned
            // again.
            set { m_setContentCommand = value; fireCanExecuteChanged(); }
        }

        private readonly RadDock m_radDock;

        public LoadLayoutCommand(RadDock radDock)
        {
            if (radDock == null) {
                throw new ArgumentNullException("radDock");
            }

            m_radDock = radDock;
        }

        #region ICommand

        public event EventHandler CanExecuteChanged;

        /// <summary>
        /// The first matching interface wins. For example, a Stream that also implements
        /// IConfigFilePathProvider is judged as a path. Any other type gives false.
        /// </summary>
        bool ICommand.CanExecute(object parameter)
        {
            if (parameter == null) {
                return false;
            }
            var parameterType = parameter.GetType();

            if (typeof(IConfigFilePathProvider).IsAssignableFrom(parameterType)) {
                return CanExecute((IConfigFilePathProvider)parameter);
            }
            if (typeof(ILayoutStreamProvider).IsAssignableFrom(parameterType)) {
                return CanExecute((ILayoutStreamProvider)parameter);
            }
            if (typeof(Stream).IsAssignableFrom(parameterType)) {
                return CanExecute((Stream)parameter);
            }

            return false;
        }

        /// <summary>
        /// A parameter of no known type loads nothing here but still runs setRadDockContent.
        /// </summary>
        void ICommand.Execute(object parameter)
        {
            if (parameter == null) {
                throw new ArgumentNullException("parameter");
            }
            var parameterType = parameter.GetType();

            if (typeof(IConfigFilePathProvider).IsAssignableFrom(parameterType)) {
                m_radDock.LoadFromXml(((IConfigFilePathProvider)parameter).ConfigFilePath);
            }
            else if (typeof(ILayoutStreamProvider).IsAssignableFrom(parameterType)) {
                m_radDock.LoadFromXml(((ILayoutStreamProvider)parameter).LayoutStream);
            }
            else if (typeof(Stream).IsAssignableFrom(parameterType)) {
                m_radDock.LoadFromXml((Stream)parameter);
            }

            setRadDockContent();
        }

        #endregion

        /// <summary>
        /// File loading also requires ProgramProperties.StartWithLayout to be true, which the
        /// stream overloads do not check.
        /// </summary>
        public bool CanExecute(IConfigFilePathProvider pathProvider)
        {
            return pathProvider != null && File.Exists(pathProvider.ConfigFilePath) && HIT.Contract.ProgramProperties.StartWithLayout;
        }

        public bool CanExecute(ILayoutStreamProvider streamProvider)
        {
            // The provider's LayoutStream is read here and again in Execute.
            return streamProvider != null && CanExecute(streamProvider.LayoutStream);
        }

        public bool CanExecute(Stream stream)
        {
            // A readable stream is enough; its position and content are not checked.
            return stream != null && stream.CanRead;
        }

        /// <summary>
        /// There is no file or flag check here, so CanExecute must pass first.
        /// </summary>
        public void Execute(IConfigFilePathProvider pathProvider)
        {
            if (pathProvider == null) {
                throw new ArgumentNullException("parameter");
            }

            m_radDock.LoadFromXml(pathProvider.ConfigFilePath);

            setRadDockContent();
        }

        public void Execute(ILayoutStreamProvider streamProvider)
        {
            if (streamProvider == null) {
                throw new ArgumentNullException("parameter");
            }

            m_radDock.LoadFromXml(streamProvider.LayoutStream);

            setRadDockContent();
        }

        public void Execute(Stream stream)
        {
            if (stream == null) {
                throw new ArgumentNullException("parameter");
            }

            m_radDock.LoadFromXml(stream);

            setRadDockContent();
        }

        /// <summary>
        /// The handler is copied to a local so that an unsubscribe between the null check and the
        /// call cannot cause a null invocation.
        /// </summary>
        private void fireCanExecuteChanged()
        {
            var handler = CanExecuteChanged;

            if (handler != null) {
                handler(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Content is set only when a command exists and accepts the dock. Headers are set in
        /// either case.
        /// </summary>
        private void setRadDockContent()
        {
            if (m_setContentCommand != null && m_setContentCommand.CanExecute(m_radDock)) {
                m_setContentCommand.Execute(m_radDock);
            }

            var headerCommand = new SetDockPanelHeaderCommand();
            if (headerCommand.CanExecute(m_radDock))
                headerCommand.Execute(m_radDock);
        }
    }
}
