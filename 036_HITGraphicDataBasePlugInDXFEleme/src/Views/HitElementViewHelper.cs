/*
 * Tracks the current item of a collection view as a bindable property. Setting View moves a weak
 * CurrentChanged subscription from the old view to the new one and takes over the new view's
 * current item. Each later change of currency on that view updates Current, which raises
 * PropertyChanged only when the item actually changes.
 */
using System;
using System.ComponentModel;
using System.Windows;

using FentaVan.WPF.Controls;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Views
{
    internal class HitElementViewHelper : AbstractViewModel, IWeakEventListener
    {
        public static readonly PropertyChangedEventArgs m_viewArgs = HIT.PlugIn.LambdaHelper.CreatePropertyChangedArgs((HitElementViewHelper o) => o.View);
        public static readonly PropertyChangedEventArgs m_currentArgs = HIT.PlugIn.LambdaHelper.CreatePropertyChangedArgs((HitElementViewHelper o) => o.Current);
        private ICollectionView m_view;
        private IHitElementWrapper m_current;
        public HitElementViewHelper()
        {
        }

        public ICollectionView View
        {
            get
            {
                return this.m_view;
            }
            set
            {
                // Listening weakly through CurrentChangedEventManager keeps a dropped view from
                // being held alive by this helper, and removing the old listener first stops that
                // view's changes from reaching Current.
                if (this.m_view != value)
                {
                    if (this.m_view != null)
                    {
                        CurrentChangedEventManager.RemoveListener(this.m_view, this);
                    }

                    this.m_view = value;

                    if (this.m_view != null)
                    {
                        CurrentChangedEventManager.AddListener(this.m_view, this);
                        // A new view with no current item leaves Current at its previous value.
                        if (this.m_view.CurrentItem != null)
                        {
                            this.Current = (IHitElementWrapper)this.m_view.CurrentItem;
                        }
                    }

                    this.firePropertyChangedEvent(m_viewArgs);
                }
            }
        }

        public IHitElementWrapper Current
        {
            get
            {
                return this.m_current;
            }
            set
            {
                if (this.m_current != value)
                {
                    this.m_current = value;
                    this.firePropertyChangedEvent(m_currentArgs);
                }
            }
        }

        /// <summary>
        /// Handles only CurrentChanged from the view currently held; events from any other sender
        /// or manager return false.
        /// </summary>
        bool IWeakEventListener.ReceiveWeakEvent(Type managerType, object sender, EventArgs e)
        {
            if (typeof(CurrentChangedEventManager).IsAssignableFrom(managerType) && sender == this.m_view)
            {
                // The cast requires items to be IHitElementWrapper or null.
                this.Current = (IHitElementWrapper)this.m_view.CurrentItem;
                return true;
            }

            return false;
        }
    }
}
