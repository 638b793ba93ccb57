/*
 * View model for the wizard's component tree page, holding the tree items and the Select all and
 * Select none buttons. The parameterless constructor only creates an empty item list and the two
 * buttons. The provider constructor chains to it, then adds one root item built from the data
 * element service's root component and checks it. Both buttons set IsChecked on the component
 * items held directly in Items, so with the provider constructor they act on the single root item.
 * Each property setter raises its change event only when the new reference differs from the stored
 * one.
 */
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using FentaVan.WPF.Controls;
using SellaVia.Services;
using HIT.Contract;
using HIT.Resources;
using System.Linq;
using FentaVan.Extensions;
using FentaVan.Windows.ViewModels;

namespace HIT.Windows.ViewModels
{
    internal class TreeViewModel : AbstractControlViewModel
    {
        readonly IServiceProvider m_serviceProvider;
        ObservableCollection<TreeItemViewModel> m_items;
        /// <summary>
        /// The event args are built once per type and reused for every Items change notification;
        /// the other two cached args work the same way for their properties.
        /// </summary>
        static readonly PropertyChangedEventArgs m_itemsArgs = EventExtensions.CreatePropertyChangedArgs<TreeViewModel>(o => o.Items);
        ButtonViewModel m_selectAll;
        static readonly PropertyChangedEventArgs m_selectAllArgs = EventExtensions.CreatePropertyChangedArgs<TreeViewModel>(o => o.SelectAll);
        ButtonViewModel m_selectNone;
        static readonly PropertyChangedEventArgs m_selectNoneArgs = EventExtensions.CreatePropertyChangedArgs<TreeViewModel>(o => o.SelectNone);

        public TreeViewModel()
        {
            Items = new ObservableCollection<TreeItemViewModel>();
            SelectAll = new ButtonViewModel
            {
                Content = TreeViewResource.SelectAll,
                Command = new DelegateCommand(selectAll)
            };
            SelectNone = new ButtonViewModel
            {
                Content = TreeViewResource.SelectNone,
                Command = new DelegateCommand(selectNone)
            };
        }

        public TreeViewModel(IServiceProvider serviceProvider)
            : this()
        {
            m_serviceProvider = serviceProvider.ThrowIfNull("serviceProvider");

            // The provider must supply an IDataElementService whose Root is set; the root item
            // also receives the provider.
            var component = new ComponentTreeItemViewModel(m_serviceProvider.GetService<IDataElementService>().Root.RootComponent, serviceProvider);
            Items.Add(component);
            // The tree starts with everything checked; the command parameter is unused, so null is
            // passed.
            selectAll(null);
        }

        public ObservableCollection<TreeItemViewModel> Items
        {
            get
            {
                return m_items;
            }
            set
            {
                if (m_items != value)
                {
                    m_items = value;
                    firePropertyChangedEvent(m_itemsArgs);
                }
            }
        }

        public ButtonViewModel SelectAll
        {
            get
            {
                return m_selectAll;
            }
            set
            {
                if (m_selectAll != value)
                {
                    m_selectAll = value;
                    firePropertyChangedEvent(m_selectAllArgs);
                }
            }
        }

        public ButtonViewModel SelectNone
        {
            get
            {
                return m_selectNone;
            }
            set
            {
                if (m_selectNone != value)
                {
                    m_selectNone = value;
                    firePropertyChangedEvent(m_selectNoneArgs);
                }
            }
        }

        void selectAll(object parameter)
        {
            // Only top-level items are visited, and OfType skips any item that is not a
            // ComponentTreeItemViewModel.
            foreach (var componentItem in Items.OfType<ComponentTreeItemViewModel>())
            {
                componentItem.IsChecked = true;
            }
        }

        void selectNone(object parameter)
        {
            foreach (var componentItem in Items.OfType<ComponentTreeItemViewModel>())
            {
                componentItem.IsChecked = false;
            }
        }
    }
}
