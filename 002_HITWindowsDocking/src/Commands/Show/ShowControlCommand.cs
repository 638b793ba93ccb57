using System;
using System.Windows.Forms;

using SellaVia.Common;
using Telerik.WinControls.UI.Docking;

namespace HIT.Windows.Docking.Commands.Show
{
	/// <summary>
	/// Eine Klasse, die einen Command zur Verfügung stellt, der ein spezifisches Control auf dem RadDock anzeigt (<see cref="ShowDockingWindowByContentCommand"/>)
	/// </summary>
	public sealed class ShowControlCommand : ICommand
    {
        private readonly ShowDockingWindowByContentCommand m_command;

        private readonly Control m_commandParameter;

        /// <summary>
        /// This class never raises CanExecuteChanged, so callers must query CanExecute themselves.
        /// </summary>
        public event EventHandler CanExecuteChanged;

        /// <summary>
        /// Initialisiert eine neue Instanz mit den angegebenen Parametern.
        /// </summary>
        /// <param name="radDock">Das zu verwendende <see cref="RadDock"/>-Object.</param>
        /// <param name="control">Das anzuzeigende <see cref="Control"/>.</param> 
        public ShowControlCommand(RadDock radDock, Control control)
		{
            // radDock and control are passed on unchecked, so a null control reaches the wrapped
            // command as it is.
            m_command = new ShowDockingWindowByContentCommand(radDock);
            m_commandParameter = control;
        }
		
        /// <summary>
		/// Liefert das Control.
		/// </summary>
		public Control Control { get { return m_commandParameter; } }

        /// <summary>
        /// Prüft, ob der Command ausgeführt werden kann.
        /// </summary>
        /// <returns></returns>
        public bool CanExecute()
        {
            return m_command.CanExecute(m_commandParameter);
        }

        /// <summary>
        /// Führt den Command aus.
        /// </summary>
        public void Execute()
        {
            m_command.Execute(m_commandParameter);
        }

        /// <summary>
        /// The ICommand argument is ignored. The control given at construction is always used.
        /// </summary>
        bool ICommand.CanExecute(object parameter)
        {
            return CanExecute();
        }

        void ICommand.Execute(object parameter)
        {
            Execute();
        }
    }
}
