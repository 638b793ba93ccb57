/*
 * Wraps an action delegate as a WPF ICommand whose enabled state is either set directly through
 * Enabled or recomputed by an optional predicate on each CanExecute call. CanExecuteChanged is
 * raised when Enabled is assigned, and also when the predicate's answer differs from the stored
 * state. DisplayText is a separate bindable label that notifies through PropertyChanged.
 */
using System;
using System.Windows.Input;
using System.ComponentModel;

namespace HIT.Windows.Commands
{
    public class ActionCommand : ICommand, INotifyPropertyChanged
    {
        public delegate bool CanExecuteDelegate(object parameter);

        private Action<object> action;
        private CanExecuteDelegate canExecute;

        public event PropertyChangedEventHandler PropertyChanged;
        public ActionCommand(Action<object> action)
            : this(action, null)
        {
        }

        bool enabled = true;
        string displayText = string.Empty;

        public ActionCommand(Action<object> action,
                             CanExecuteDelegate canExecute)
        {
            this.action = action;
            this.canExecute = canExecute;
        }

        public string DisplayText
        {
            get { return displayText; }
            set
            {
                // Only an actual change raises PropertyChanged.
                if (displayText != value)
                {
                    displayText = value;
                    firePropertyChanged("DisplayText");
                }
            }
        }

        public bool Enabled
        {
            get { return enabled; }
            set
            {
                // The event is raised on every assignment, even an unchanged one. When a predicate
                // is present, the next CanExecute call overwrites this value.
                enabled = value;
                if (CanExecuteChanged != null)
                    CanExecuteChanged(this, EventArgs.Empty);
            }
        }
        public bool CanExecute(object parameter)
        {
            // With a predicate, its result is stored in enabled and the event fires only when it
            // flips. For example, true followed by false raises it once. Without a predicate, the
            // last assigned Enabled value is returned.
            if (canExecute != null)
            {
                bool oldValue = enabled;
                enabled = canExecute(parameter);
                if (oldValue != enabled)
                {
                    if (CanExecuteChanged != null)
                        CanExecuteChanged(this, EventArgs.Empty);
                }
            }

            return enabled;
        }

        public event EventHandler CanExecuteChanged;
        public void Execute(object parameter)
        {
            // With a null action, Execute does nothing.
            if (action != null)
                action(parameter);
        }

        protected void firePropertyChanged(string propertyName)
        {
            if (PropertyChanged != null)
                PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
        }
    }
}
