/*
 * Wraps an ICommand together with a stored parameter, so callers can run it without passing one.
 * The ICommand members ignore their own argument and forward the stored Parameter instead.
 * CanExecuteChanged is raised whenever Parameter is set and whenever the wrapped command raises
 * its own event.
 */
using System;

using SellaVia.Common;

namespace HIT.Windows.Docking.Commands
{
	internal class ParameterCommand : ICommand
    {
        private readonly ICommand m_command;

        private object m_parameter;

        public event EventHandler CanExecuteChanged;

        public ParameterCommand(ICommand command)
        {
            if (command == null) { throw new ArgumentNullException("command"); }
            m_command = command;
            m_command.CanExecuteChanged += OnCommandCanExecuteChanged;
        }

        public object Parameter
        {
            get { return m_parameter; }
            set
            {
                // Raised on every assignment, even when the same value is set again.
                m_parameter = value;
                fireCanExecuteChanged();
            }
        }

        bool ICommand.CanExecute(object parameter)
        {
            return CanExecute();
        }

        void ICommand.Execute(object parameter)
        {
            Execute();
        }

        public bool CanExecute()
        {
            return m_command.CanExecute(Parameter);
        }

        public void Execute()
        {
            m_command.Execute(Parameter);
        }

        private void OnCommandCanExecuteChanged(object sender, EventArgs e)
        {
            fireCanExecuteChanged();
        }

        private void fireCanExecuteChanged()
        {
            // The delegate is copied first, so a handler removed between the check and the call
            // cannot cause a null invocation.
            EventHandler handler = CanExecuteChanged;
            if (handler != null) { handler(this, EventArgs.Empty); }
        }
    }
}
