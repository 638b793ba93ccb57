/*
 * Exposes a CollectionViewSource's MultiSelectCollectionView, its SelectedItems and its current
 * item as bindable properties that follow the source. A value-changed handler on the source's View
 * property feeds the View setter, which moves weak listeners to the new view and copies its
 * current item and selection. After that, current-changed events keep Graphic in step.
 */
using System;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Linq.Expressions;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using FentaVan.Extensions;
using FentaVan.WPF.Controls;
using FentaVan.WPF.Controls.MultiSelect;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Views
{
    public sealed class MultiCollectionViewSourceViewModel<T>
        : AbstractViewModel,
          IWeakEventListener
    {
        public static readonly PropertyChangedEventArgs m_viewArgs = EventExtensions.CreatePropertyChangedArgs<MultiCollectionViewSourceViewModel<T>>(o => o.View);

        public static readonly PropertyChangedEventArgs m_selectedItemsArgs = EventExtensions.CreatePropertyChangedArgs<MultiCollectionViewSourceViewModel<T>>(o => o.SelectedItems);

        public static readonly PropertyChangedEventArgs m_graphicArgs = EventExtensions.CreatePropertyChangedArgs<MultiCollectionViewSourceViewModel<T>>(o => o.Graphic);

        private readonly CollectionViewSource m_source;

        private MultiSelectCollectionView<T> m_view;

        private ObservableCollection<T> m_selectedItems;

        private T m_graphic;

        public MultiCollectionViewSourceViewModel(CollectionViewSource source)
        {
            m_source = source.ThrowIfNull("source");
            // Follows later replacements of the source's view. The handler casts the new view, so
            // a view that is not a MultiSelectCollectionView<T> throws InvalidCastException.
            DependencyPropertyDescriptor.FromProperty(
                CollectionViewSource.ViewProperty,
                typeof(CollectionViewSource)).AddValueChanged(source,
                                                              (o, s) =>
                                                              View =
                                                              (MultiSelectCollectionView<T>)
                                                              ((CollectionViewSource)o).View);
            // Reads the view present now, since the value-changed handler fires only on later
            // changes.
            View = (MultiSelectCollectionView<T>)source.View;
        }

        public CollectionViewSource Source
        {
            get
            {
                return m_source;
            }
        }

        public MultiSelectCollectionView<T> View
        {
            get
            {
                return m_view;
            }
            set
            {
                // Listeners go through the weak event managers, so the view does not keep this
                // model alive through its events. The old view is unhooked before the new one is
                // hooked.
                if (m_view != value)
                {
                    if (m_view != null)
                    {
                        CurrentChangedEventManager.RemoveListener(m_view, this);
                    }
                    m_view = value;
                    if (m_view != null)
                    {
                        CurrentChangedEventManager.AddListener(m_view, this);
                        // Graphic and SelectedItems are refreshed only for a non-null view;
                        // setting View to null leaves both at their previous values.
                        Graphic = (T)m_view.CurrentItem;
                        SelectedItems = m_view.SelectedItems;
                    }
                    firePropertyChangedEvent(m_viewArgs);
                }
            }
        }

        public ObservableCollection<T> SelectedItems
        {
            get
            {
                return m_selectedItems;
            }
            // This is set only from the View setter, and the collection listener moves from the
            // old collection to the new one.
            private set
            {
                if (m_selectedItems != value)
                {
                    if (m_selectedItems != null)
                    {
                        CollectionChangedEventManager.RemoveListener(m_selectedItems, this);
                    }
                    m_selectedItems = value;
                    if (m_selectedItems != null)
                    {
                        CollectionChangedEventManager.AddListener(m_selectedItems, this);
                    }
                    firePropertyChangedEvent(m_selectedItemsArgs);
                }
            }
        }

        public T Graphic
        {
            get
            {
                return m_graphic;
            }
            private set
            {
                // Casting to object makes this a reference comparison, so an equal but distinct
                // instance still counts as a change.
                if ((object)m_graphic != (object)value)
                {
                    m_graphic = value;
                    firePropertyChangedEvent(m_graphicArgs);
                }
            }
        }

        bool IWeakEventListener.ReceiveWeakEvent(Type managerType, object sender, EventArgs e)
        {
            if (typeof(CollectionChangedEventManager).IsAssignableFrom(managerType))
            {
                if (sender == m_selectedItems)
                {
                    // Selection changes are accepted but change nothing here; Graphic follows only
                    // the current item.
                    return true;
                }
            }
            else if (typeof(CurrentChangedEventManager).IsAssignableFrom(managerType))
            {
                if (sender == m_view)
                {
                    // Keeps the current position on an item. Moving to the first or last raises
                    // CurrentChanged again, and when the move lands on an item, that second pass
                    // reaches the else branch and updates Graphic.
                    if (m_view.IsCurrentBeforeFirst)
                    {
                        m_view.MoveCurrentToFirst();
                    }
                    else if (m_view.IsCurrentAfterLast)
                    {
                        m_view.MoveCurrentToLast();
                    }
                    else
                    {
                        Graphic = (T)m_view.CurrentItem;
                    }
                    return true;
                }
            }
            // Events from other senders, such as a view or collection no longer tracked, are
            // reported as not handled.
            return false;
        }
    }
}
