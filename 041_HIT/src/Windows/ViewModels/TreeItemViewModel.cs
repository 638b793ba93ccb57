using System.Collections.ObjectModel;
using System.ComponentModel;
using FentaVan.Extensions;
using FentaVan.Windows.ViewModels;

namespace HIT.Windows.ViewModels
{
	/// <summary>
	/// Represents the base class of the TreeViewItem ViewModels.
	/// </summary>
	/// <seealso cref="FentaVan.Windows.ViewModels.AbstractControlViewModel" />
	public class TreeItemViewModel : AbstractControlViewModel
	{
		private static readonly PropertyChangedEventArgs m_childrenArgs = EventExtensions.CreatePropertyChangedArgs<TreeItemViewModel>(o => o.Children);
		private ObservableCollection<TreeItemViewModel> m_children;
		private static readonly PropertyChangedEventArgs m_isExpandedArgs = EventExtensions.CreatePropertyChangedArgs<TreeItemViewModel>(o => o.IsExpanded);
		/// <summary>
		/// Items start expanded, so the whole tree is open when it is first shown.
		/// </summary>
		private bool m_isExpanded = true;
		private static readonly PropertyChangedEventArgs m_isSelectedArgs = EventExtensions.CreatePropertyChangedArgs<TreeItemViewModel>(o => o.IsSelected);
		private bool m_isSelected;

		/// <summary>
		/// Initializes a new instance of the <see cref="TreeItemViewModel"/> class.
		/// </summary>
		public TreeItemViewModel()
		{
			Children = new ObservableCollection<TreeItemViewModel>();
			// Subclasses get their own property changes through the virtual OnPropertyChanged,
			// without adding handlers of their own.
			PropertyChanged += OnPropertyChanged;
		}

		/// <summary>
		/// Gets the child items.
		/// </summary>
		/// <value>The children.</value>
		public ObservableCollection<TreeItemViewModel> Children
		{
			get { return m_children; }
			set
			{
				// Replacing the collection raises a notification; changes made inside the same
				// collection are reported by the collection itself.
				if (!ReferenceEquals(m_children, value))
				{
					m_children = value;
					this.firePropertyChangedEvent(m_childrenArgs);
				}
			}
		}
		/// <summary>
		/// Gets or sets a value indicating whether this <see cref="TreeItemViewModel"/> is expanded.
		/// </summary>
		/// <value><c>true</c> if expanded; otherwise, <c>false</c>.</value>
		public bool IsExpanded
		{
			get { return m_isExpanded; }
			set
			{
				if (!Equals(m_isExpanded, value))
				{
					m_isExpanded = value;
					this.firePropertyChangedEvent(m_isExpandedArgs);
				}
			}
		}

		/// <summary>
		/// Gets or sets a value indicating whether this <see cref="TreeItemViewModel" /> is selected.
		/// </summary>
		/// <value><c>true</c> if selected; otherwise, <c>false</c>.</value>
		public bool IsSelected
		{
			get { return m_isSelected; }
			set
			{
				if (!Equals(m_isSelected, value))
				{
					m_isSelected = value;
					this.firePropertyChangedEvent(m_isSelectedArgs);
				}
			}
		}

		/// <summary>
		/// Method is called, when a property was changed.
		/// </summary>
		/// <param name="sender">The source of the property changes.</param>
		/// <param name="e">The <see cref="System.ComponentModel.PropertyChangedEventArgs"/> instance containing the event data.</param>
		protected virtual void OnPropertyChanged(object sender, PropertyChangedEventArgs e)
		{
			// The comparison by reference relies on the static argument object passed to every
			// IsSelected notification.
			if (ReferenceEquals(e, m_isSelectedArgs))
			{
				OnSelectedChanged();
			}
		}

		/// <summary>
		/// Method is called when the 'IsSelected' property was changed.
		/// </summary>
		protected virtual void OnSelectedChanged() { }
	}
}
