/*
 * Holds a button's content, command and visibility, and raises PropertyChanged through the base
 * class only when a setter receives a different value, using one argument object per property that
 * is created once for the type.
 */
using System.ComponentModel;
using System.Windows.Input;
using FentaVan.Extensions;

namespace FentaVan.Windows.ViewModels
{
    /// <summary>A button: its content, the command it runs and whether it is shown.</summary>
    public class ButtonViewModel : AbstractControlViewModel
    {
        /// <summary>
        /// The lambdas name the property, so a rename keeps the event name in step; the same
        /// arguments are shared by every instance.
        /// </summary>
        private static readonly PropertyChangedEventArgs m_contentArgs = EventExtensions.CreatePropertyChangedArgs<ButtonViewModel>(o => o.Content);
        private static readonly PropertyChangedEventArgs m_commandArgs = EventExtensions.CreatePropertyChangedArgs<ButtonViewModel>(o => o.Command);
        private static readonly PropertyChangedEventArgs m_isVisibleArgs = EventExtensions.CreatePropertyChangedArgs<ButtonViewModel>(o => o.IsVisible);

        private object m_content;
        private ICommand m_command;
        private bool m_isVisible = true;

        public object Content
        {
            get { return m_content; }
            // Object.Equals handles null on either side; setting the value already held raises
            // nothing.
            set { if (!Equals(m_content, value)) { m_content = value; firePropertyChangedEvent(m_contentArgs); } }
        }

        public ICommand Command
        {
            get { return m_command; }
            set { if (!Equals(m_command, value)) { m_command = value; firePropertyChangedEvent(m_commandArgs); } }
        }

        public bool IsVisible
        {
            get { return m_isVisible; }
            set { if (m_isVisible != value) { m_isVisible = value; firePropertyChangedEvent(m_isVisibleArgs); } }
        }
    }
}
