/*
 * Holds the state behind a combo box of measurement values. Setting Items wraps each value in an
 * item view model carrying the current Unit, builds a default collection view over them, and
 * copies that view's current item into SelectedItem. Changing Unit pushes the new unit into every
 * item, so each item notifies a new Unit and DisplayText. Each property raises PropertyChanged
 * only when its value actually changes, reusing static event arguments.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Data;
using SellaVia.Measurement;

namespace FentaVan.WPF.Controls.Measurement
{
    /// <summary>An entry of a measurement combo box: a value shown in the box's unit.</summary>
    public class MeasurementComboBoxItemViewModel<T> : AbstractViewModel
    {
        /// <summary>
        /// Shared by all instances, so raising a change allocates no new event arguments.
        /// </summary>
        private static readonly PropertyChangedEventArgs m_unitArgs = new PropertyChangedEventArgs(nameof(Unit));
        private static readonly PropertyChangedEventArgs m_displayTextArgs = new PropertyChangedEventArgs(nameof(DisplayText));
        private MeasurementUnit<T> m_unit;

        public T Content { get; set; }

        public MeasurementUnit<T> Unit
        {
            get { return m_unit; }
            set
            {
                if (!Equals(m_unit, value))
                {
                    m_unit = value;
                    firePropertyChangedEvent(m_unitArgs);
                    // DisplayText is raised too, so bindings re-read the text that a derived item
                    // may build from the unit.
                    firePropertyChangedEvent(m_displayTextArgs);
                }
            }
        }

        public virtual string DisplayText
        {
            get { return Convert.ToString(Content); }
        }
    }

    /// <summary>
    /// A combo box of measurement values: <see cref="Items"/> fills its <see cref="View"/>, the
    /// current entry of the view is the <see cref="SelectedItem"/>, and all entries show their
    /// value in <see cref="Unit"/>.
    /// </summary>
    public class MeasurementComboBoxViewModel<T> : AbstractViewModel
    {
        private static readonly PropertyChangedEventArgs m_viewArgs = new PropertyChangedEventArgs(nameof(View));
        private static readonly PropertyChangedEventArgs m_unitArgs = new PropertyChangedEventArgs(nameof(Unit));
        private static readonly PropertyChangedEventArgs m_selectedItemArgs = new PropertyChangedEventArgs(nameof(SelectedItem));
        private static readonly PropertyChangedEventArgs m_isEnabledArgs = new PropertyChangedEventArgs(nameof(IsEnabled));

        private ICollectionView m_view;
        private MeasurementUnit<T> m_unit;
        private T m_selectedItem;
        private bool m_isEnabled = true;

        public IEnumerable<T> Items
        {
            set
            {
                // Unhooks the old view first; otherwise a replaced view could still overwrite
                // SelectedItem.
                if (m_view != null) m_view.CurrentChanged -= OnViewCurrentChanged;
                // Wraps each value through createComboBoxItem, so every source element is an item
                // view model; a null sequence throws here.
                m_view = CollectionViewSource.GetDefaultView(value.Select(createComboBoxItem).ToList());
                m_view.CurrentChanged += OnViewCurrentChanged;
                firePropertyChangedEvent(m_viewArgs);
                // Syncs SelectedItem at once instead of waiting for a CurrentChanged event; an
                // empty list gives default(T).
                OnViewCurrentChanged(m_view, EventArgs.Empty);
            }
        }

        public ICollectionView View
        {
            get { return m_view; }
        }

        public MeasurementUnit<T> Unit
        {
            get { return m_unit; }
            set
            {
                if (!Equals(m_unit, value))
                {
                    m_unit = value;
                    if (m_view != null)
                    {
                        // The cast holds because Items only ever fills the view through
                        // createComboBoxItem.
                        foreach (MeasurementComboBoxItemViewModel<T> item in m_view.SourceCollection) item.Unit = value;
                    }
                    firePropertyChangedEvent(m_unitArgs);
                }
            }
        }

        public T SelectedItem
        {
            get { return m_selectedItem; }
            set
            {
                // Setting SelectedItem only stores and notifies; it does not move the view's
                // current item.
                if (!Equals(m_selectedItem, value))
                {
                    m_selectedItem = value;
                    firePropertyChangedEvent(m_selectedItemArgs);
                }
            }
        }

        public bool IsEnabled
        {
            get { return m_isEnabled; }
            set
            {
                if (m_isEnabled != value)
                {
                    m_isEnabled = value;
                    firePropertyChangedEvent(m_isEnabledArgs);
                }
            }
        }

        protected virtual void OnViewCurrentChanged(object sender, EventArgs args)
        {
            // CurrentItem is null when the view is empty or has no current position, giving
            // default(T) below.
            var current = m_view.CurrentItem as MeasurementComboBoxItemViewModel<T>;
            SelectedItem = current == null ? default(T) : current.Content;
        }

        protected virtual MeasurementComboBoxItemViewModel<T> createComboBoxItem(T content)
        {
            // The item takes the unit current at creation; later changes reach it through the Unit
            // setter.
            return new MeasurementComboBoxItemViewModel<T> { Content = content, Unit = Unit };
        }
    }
}
