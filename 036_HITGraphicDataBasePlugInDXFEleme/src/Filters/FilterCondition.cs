/*
 * Holds one selectable filter criterion: a header, an enabled flag and a selected item, optionally
 * tied to an ICollectionView. Attaching a view subscribes weakly to its current-item changes, and
 * each change is copied into SelectedItem, so moving the view's cursor updates the condition.
 * Changes to IsEnabled or SelectedItem raise both PropertyChanged and the obsolete
 * ConditionChanged event, which the height-offset filter still listens to. Changes to Header and
 * View raise only PropertyChanged.
 */
using System;
using System.ComponentModel;
using System.Windows;
using FentaVan.WPF.Controls;
using HIT.PlugIn;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Filters
{
    /// <summary>Represent a 1-of-n filter.</summary>
    public class FilterCondition : AbstractViewModel, IWeakEventListener,IFilterCondition
    {
        #region Properties

        private string m_header = string.Empty;

        private bool m_isEnabled;

        private object m_selectedItem;

        private ICollectionView m_view;

        #endregion Properties

        #region Change Notify EventArgs

        /// <summary>
        /// These argument objects are built once per type and reused on every notification.
        /// </summary>
        private static readonly PropertyChangedEventArgs m_headerArgs =
            LambdaHelper.CreatePropertyChangedArgs((FilterCondition o) => o.Header);

        private static readonly PropertyChangedEventArgs m_isEnabledArgs =
            LambdaHelper.CreatePropertyChangedArgs((FilterCondition o) => o.IsEnabled);

        private static readonly PropertyChangedEventArgs m_selectedItemArgs =
            LambdaHelper.CreatePropertyChangedArgs((FilterCondition o) => o.SelectedItem);

        private static readonly PropertyChangedEventArgs m_viewArgs =
            LambdaHelper.CreatePropertyChangedArgs((FilterCondition o) => o.View);
        [Obsolete("-> PropertyChanged")]
        public event EventHandler ConditionChanged;
        #endregion Change Notify EventArgs

        #region Methods

        public FilterCondition()
        {
        }

        public bool IsEnabled
        {
            get { return m_isEnabled; }
            set
            {
                if (value != m_isEnabled)
                {
                    m_isEnabled = value;
                    firePropertyChangedEvent(m_isEnabledArgs);
                    fireConditionChanged();
                }
            }
        }

        /// <summary>Gets or sets currently selected item.</summary>
        public object SelectedItem
        {
            get { return m_selectedItem; }
            set
            {
                // Equals is used instead of reference comparison, so an equal value from another
                // source counts as the same selection and fires nothing.
                if (!Equals(m_selectedItem, value))
                {
                    m_selectedItem = value;
                    firePropertyChangedEvent(m_selectedItemArgs);
                    fireConditionChanged();
                }
            }
        }

        public string Header
        {
            get { return m_header; }
            set
            {
                if (value != m_header)
                {
                    m_header = value;
                    firePropertyChangedEvent(m_headerArgs);
                }
            }
        }

        public ICollectionView View
        {
            get { return m_view; }
            set
            {
                if (!ReferenceEquals(m_view, value))
                {
                    // The listener moves from the old view to the new one, so the old view's
                    // cursor no longer reaches this object. Setting a view does not copy its
                    // CurrentItem; SelectedItem keeps its value until the new view's cursor moves.
                    if (m_view != null)
                        CurrentChangedEventManager.RemoveListener(m_view, this);
                    m_view = value;
                    if (m_view != null)
                        CurrentChangedEventManager.AddListener(m_view, this);
                    firePropertyChangedEvent(m_viewArgs);
                }
            }
        }

        bool IWeakEventListener.ReceiveWeakEvent(Type managerType, object sender, EventArgs e)
        {
            // Only current-item changes from the view now attached are handled. Assigning
            // CurrentItem to SelectedItem raises both change events if the value differs.
            if (typeof (CurrentChangedEventManager).IsAssignableFrom(managerType) && ReferenceEquals(m_view, sender))
            {
                SelectedItem = m_view.CurrentItem;
                return true;
            }
            return false;
        }
        [Obsolete("-> PropertyChanged")]
        protected void fireConditionChanged()
        {
            var h = ConditionChanged;
            if (h != null) h(this, EventArgs.Empty);
        }

        #endregion Methods
    }
}
