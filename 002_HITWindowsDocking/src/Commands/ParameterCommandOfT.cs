/*
 * Typed form of the parameter wrapper: it holds a T and forwards it to an AbstractCommand of T,
 * ignoring the object argument that ICommand callers pass. Setting Parameter, or any change
 * signalled by the wrapped command, raises CanExecuteChanged with this wrapper as the sender.
 */
using System;

using SellaVia.Common;

namespace HIT.Windows.Docking.Commands
{
    internal sealed class ParameterCommand<T> : ICommand
    {
        private readonly AbstractCommand<T> m_command;

        private T m_parameter;

        public event EventHandler CanExecuteChanged;
        
        public ParameterCommand(AbstractCommand<T> command)
        {
            if (command == null) throw new ArgumentNullException("command");

            m_command = command;
            m_command.CanExecuteChanged += OnCommandCanExecuteChanged;
        }

        public T Parameter
        {
            get { return m_parameter; }
            set
            {
                m_parameter = value;
                fireCanExecuteChanged();
            }
        }

        /// <summary>
        /// Until Parameter is set it is default(T), for example null for a reference type, and that
        /// value is what the wrapped command receives.
        /// </summary>
        public bool CanExecute(object parameter)
        {
            return m_command.CanExecute(Parameter);
        }

        public void Execute(object parameter)
        {
            m_command.Execute(Parameter);
        }

        private void OnCommandCanExecuteChanged(object sender, EventArgs e)
        {
            fireCanExecuteChanged();
        }

        private void fireCanExecuteChanged()
        {
            EventHandler handler = CanExecuteChanged;
            if (handler != null) handler(this, EventArgs.Empty);
        }
    }
}
