using System;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Windows.Media;
using FentaVan.Extensions;
using HIT.PartCommunity.Model;
using HIT.Project;
using HIT.Windows.Providers;

namespace HIT.Windows.ViewModels
{
	/// <summary>
	/// Represents the ViewModel for a position TreeViewItem.
	/// </summary>
	/// <seealso cref="HIT.Windows.ViewModels.TreeItemViewModel" />

	internal class PositionTreeItemViewModel : TreeItemViewModel
	{
		private readonly HitPosition m_position;
		private readonly IServiceProvider m_serviceProvider;
		/// <summary>
		/// The argument object is shared by all instances, so OnPropertyChanged can identify
		/// IsChecked by reference.
		/// </summary>
		private static readonly PropertyChangedEventArgs m_isCheckedArgs = EventExtensions.CreatePropertyChangedArgs<PositionTreeItemViewModel>(o => o.IsChecked);
		private bool m_isChecked;
		private static readonly PropertyChangedEventArgs m_iconArgs = EventExtensions.CreatePropertyChangedArgs<PositionTreeItemViewModel>(o => o.Icon);
		private ImageSource m_icon;

		/// <summary>
		/// Initializes a new instance of the <see cref="PositionTreeItemViewModel" /> class.
		/// </summary>
		/// <param name="position">The position.</param>
		/// <param name="serviceProvider">The service provider.</param>
		/// <exception cref="System.ArgumentNullException">
		/// position
		/// or
		/// serviceProvider
		/// </exception>
		public PositionTreeItemViewModel(HitPosition position, IServiceProvider serviceProvider)
		{
			m_position = position.ThrowIfNull(nameof(position));
			m_serviceProvider = serviceProvider.ThrowIfNull(nameof(serviceProvider));

			Icon = ImageSourceProvider.GetImageSource(this);
			// The check box is kept in step with the shared Positions collection, which is the
			// only record of which positions are selected.
			m_serviceProvider.GetService<DialogModel>().Positions.CollectionChanged += OnPositionCollectionChanged;
		}

		/// <summary>
		/// Gets the position.
		/// </summary>
		/// <value>The position.</value>
		public HitPosition Position => m_position;

		/// <summary>
		/// Gets or sets a value indicating whether this <see cref="PositionTreeItemViewModel"/> is checked.
		/// </summary>
		/// <value><c>true</c> if checked; otherwise, <c>false</c>.</value>
		public bool IsChecked
		{
			get { return m_isChecked; }
			set
			{
				if (!Equals(m_isChecked, value))
				{
					m_isChecked = value;
					this.firePropertyChangedEvent(m_isCheckedArgs);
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
		/// Method is called when IsChecked property has changed.
		/// </summary>
		protected void OnIsCheckedChanged()
		{
			// The Contains checks keep the position from being added twice and skip removing one
			// that is absent, so only a real change raises CollectionChanged.
			var positions = m_serviceProvider.GetService<DialogModel>().Positions;

			if (IsChecked && !positions.Contains(Position))
			{
				positions.Add(Position);
			}
			else if (!IsChecked && positions.Contains(Position))
			{
				positions.Remove(Position);
			}
		}

		/// <summary>
		/// Runs for every change to the collection, including those this item makes. The new value
		/// equals the current one, so the setter does not write back and the loop ends.
		/// </summary>
		private void OnPositionCollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
		{
			var positions = m_serviceProvider.GetService<DialogModel>().Positions;
			IsChecked = positions.Contains(Position);
		}
	}
}
