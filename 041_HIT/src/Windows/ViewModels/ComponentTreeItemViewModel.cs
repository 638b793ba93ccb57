using System;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Linq;
using System.Windows.Media;
using FentaVan.Extensions;
using SellaVia.Data;
using HIT.PartCommunity.Model;
using HIT.Project;
using HIT.Resources;
using HIT.Windows.Providers;

namespace HIT.Windows.ViewModels
{
	/// <summary>
	/// Represents the ViewModel for a component TreeViewItem.
	/// </summary>
	/// <seealso cref="HIT.Windows.ViewModels.TreeItemViewModel" />

	internal class ComponentTreeItemViewModel : TreeItemViewModel
	{
		private readonly StructureComponent m_component;
		private readonly IServiceProvider m_serviceProvider;
		private static readonly PropertyChangedEventArgs m_isCheckedArgs = EventExtensions.CreatePropertyChangedArgs<ComponentTreeItemViewModel>(o => o.IsChecked);
		private bool? m_isChecked;
		private static readonly PropertyChangedEventArgs m_nameArgs = EventExtensions.CreatePropertyChangedArgs<ComponentTreeItemViewModel>(o => o.Name);
		private string m_name;
		private static readonly PropertyChangedEventArgs m_iconArgs = EventExtensions.CreatePropertyChangedArgs<ComponentTreeItemViewModel>(o => o.Icon);
		private ImageSource m_icon;

		/// <summary>
		/// Initializes a new instance of the <see cref="ComponentTreeItemViewModel" /> class.
		/// </summary>
		/// <param name="component">The component.</param>
		/// <param name="serviceProvider">The service provider.</param>
		/// <exception cref="System.ArgumentNullException">
		/// component
		/// or
		/// serviceProvider
		/// </exception>
		public ComponentTreeItemViewModel(StructureComponent component, IServiceProvider serviceProvider)
		{
			m_component = component.ThrowIfNull(nameof(component));
			m_serviceProvider = serviceProvider.ThrowIfNull(nameof(serviceProvider));

			// Children are built before the name and icon are set, so PositionCount already counts
			// every position below this node when the constructor returns.
			RefreshLeafs();
			if (component.Parent == null)
			{
				// Only the root node, which has no parent, takes the localized caption; every
				// other node shows its component text.
				Name = TreeViewResource.Positions;
			}
			else
			{
				Name = Component.Text;
			}

			Icon = ImageSourceProvider.GetImageSource(this);
			// Each node in the tree subscribes to the shared Positions collection, so one add or
			// remove makes every component node recompute its check state.
			m_serviceProvider.GetService<DialogModel>().Positions.CollectionChanged += OnPositionCollectionChanged;
		}

		/// <summary>
		/// Gets the component.
		/// </summary>
		/// <value>The component.</value>
		public StructureComponent Component => m_component;

		/// <summary>
		/// Gets or sets a value indicating whether this <see cref="ComponentTreeItemViewModel"/> is checked.
		/// </summary>
		/// <value><c>true</c> if checked; <c>false</c> if unchecked; <c>null</c> if the check state is indeterminate.</value>
		public bool? IsChecked
		{
			get { return m_isChecked; }
			set
			{
				if (m_isChecked != value)
				{
					m_isChecked = value;
					this.firePropertyChangedEvent(m_isCheckedArgs);
				}
			}
		}

		/// <summary>
		/// Total number of positions below this node at any depth, counted once when the children
		/// are built.
		/// </summary>
		internal int PositionCount { get; private set; }

		/// <summary>
		/// Gets or sets the name.
		/// </summary>
		/// <value>The name.</value>
		public string Name
		{
			get { return m_name; }
			set
			{
				if (!string.Equals(m_name, value))
				{
					m_name = value;
					this.firePropertyChangedEvent(m_nameArgs);
				}
			}
		}

		/// <summary>
		/// Gets or sets the icon.
		/// </summary>
		/// <value>The icon.</value>
		public ImageSource Icon
		{
			get { return m_icon; }
			set
			{
				if (!ReferenceEquals(m_icon, value))
				{
					m_icon = value;
					this.firePropertyChangedEvent(m_iconArgs);
				}
			}
		}

		/// <summary>
		/// Method is called, when a property was changed.
		/// </summary>
		/// <param name="sender">The source of the property changes.</param>
		/// <param name="e">The <see cref="System.ComponentModel.PropertyChangedEventArgs" /> instance containing the event data.</param>
		protected override void OnPropertyChanged(object sender, PropertyChangedEventArgs e)
		{
			base.OnPropertyChanged(sender, e);

			// Matching by reference works because the same static argument object is passed to
			// every notification of IsChecked.
			if (ReferenceEquals(e, m_isCheckedArgs))
			{
				OnIsCheckedChanged();
			}
		}

		/// <summary>
		/// Method is called when the 'IsSelected' property was changed.
		/// </summary>
		protected override void OnSelectedChanged()
		{
			base.OnSelectedChanged();

			Icon = ImageSourceProvider.GetImageSource(this);
		}
		/// <summary>
		/// Method is called when the <see cref="IsChecked" /> property has changed.
		/// </summary>
		protected void OnIsCheckedChanged()
		{
			// A null, indeterminate state is never pushed down, so the tri-state value the count
			// produces leaves the children's choices as they are.
			if (IsChecked.HasValue)
			{
				var isChecked = IsChecked.Value;

				// Setting a child component cascades further down through its own handler, so one
				// tick reaches every leaf of the subtree.
				foreach (var component in Children.OfType<ComponentTreeItemViewModel>())
				{
					component.IsChecked = isChecked;
				}

				foreach (var position in Children.OfType<PositionTreeItemViewModel>())
				{
					position.IsChecked = isChecked;
				}
			}
		}

		private void OnPositionCollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
		{
			var count = countCheckedChild(this);

			// With three positions below and three checked the node is checked, with one checked
			// it is indeterminate, with none it is unchecked. A node with no positions at all has
			// a count of zero equal to zero, so it shows as checked.
			if (count == PositionCount)
			{
				IsChecked = true;
			}
			else if (count > 0)
			{
				IsChecked = null;
			}
			else
			{
				IsChecked = false;
			}
		}

		/// <summary>
		/// Counts checked positions at any depth by recursing through component nodes; any other
		/// item type adds nothing.
		/// </summary>
		private int countCheckedChild(TreeItemViewModel obj)
		{
			var result = 0;
			if (obj is ComponentTreeItemViewModel)
			{
				foreach (var child in obj.Children)
				{
					result += countCheckedChild(child);
				}
			}
			else if (obj is PositionTreeItemViewModel position && position.IsChecked)
			{
				result++;
			}

			return result;
		}

		private void RefreshLeafs()
		{
			PositionCount = 0;

			// Clearing first resets the count and children together, so calling this again does
			// not count positions twice.
			Children.Clear();

			// Component children are added before position children, whatever order they have in
			// the component list.
			foreach (var component in m_component.List.OfType<StructureComponent>())
			{
				var viewModel = new ComponentTreeItemViewModel(component, m_serviceProvider);
				PositionCount += viewModel.PositionCount;
				Children.Add(viewModel);
			}

			foreach (var position in m_component.List.OfType<HitPosition>())
			{
				var viewModel = new PositionTreeItemViewModel(position, m_serviceProvider);
				PositionCount += 1;
				Children.Add(viewModel);
			}
		}
	}
}
