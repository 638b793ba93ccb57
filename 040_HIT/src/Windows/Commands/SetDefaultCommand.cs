/*
 * Command that resets any IOption passed as its parameter to its default. It raises
 * CanExecuteChanged whenever WPF's CommandManager suggests a requery, so bound controls
 * re-evaluate it.
 */
using System;
using System.Windows.Input;

using HIT.Contract;

namespace HIT.Windows.Commands
{
    internal sealed class SetDefaultCommand : ICommand
    {
        public event EventHandler CanExecuteChanged;
        private readonly EventHandler requerySuggestedHandler;
        public SetDefaultCommand()
        {
            // CommandManager keeps only weak references to RequerySuggested handlers, so the field
            // keeps this delegate alive as long as the command.
            requerySuggestedHandler = OnRequerySuggested;
            CommandManager.RequerySuggested += requerySuggestedHandler;
        }

        public bool CanExecute(object parameter)
        {
            // True only for a non-null instance implementing IOption.
            return parameter != null && typeof(IOption).IsAssignableFrom(parameter.GetType());
        }

        public void Execute(object parameter)
        {
            // A null or non-option parameter throws rather than being ignored.
            if (!CanExecute(parameter))
                throw new ArgumentException();

            ((IOption)parameter).SetDefault();
        }

        private void fireExecuteChanged()
        {
            if (CanExecuteChanged != null)
                CanExecuteChanged(this, EventArgs.Empty);
        }

        private void OnRequerySuggested(object sender, EventArgs e)
        {
            fireExecuteChanged();
        }
    }
}
