using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Diagnostics;
using FentaVan.Extensions;
using FentaVan.WPF.Controls;
using HIT.Contract;
using HIT.PartCommunity;
using HIT.PartCommunity.Model;
using HIT.Resources;

namespace HIT.Windows.ViewModels
{
	/// <summary>
	/// Implements the ViewModel of the SummaryViewer.
	/// </summary>
	/// <seealso cref="FentaVan.Windows.ViewModels.AbstractControlViewModel" />
	internal class SummaryViewModel : FentaVan.Windows.ViewModels.AbstractControlViewModel
	{
		private readonly IServiceProvider m_serviceProvider;
		private static readonly PropertyChangedEventArgs m_partCommunityButtonArgs = EventExtensions.CreatePropertyChangedArgs<SummaryViewModel>(o => o.PartCommunityButton);
		private ButtonViewModel m_partCommunityButton;

		/// <summary>
		/// Gets the single position headers.
		/// </summary>
		/// <value>The single position headers.</value>
		public SinglePositionTableHeader SinglePositionHeaders { get; } = new SinglePositionTableHeader();

		/// <summary>
		/// Gets the summary position headers.
		/// </summary>
		/// <value>The summary position headers.</value>
		public SummaryPositionTableHeader SummaryPositionHeaders { get; } = new SummaryPositionTableHeader();

		/// <summary>
		/// Gets the single positions.
		/// </summary>
		/// <value>The single positions.</value>
		public ObservableCollection<SinglePosition> SinglePositions { get; } = new ObservableCollection<SinglePosition>();

		/// <summary>
		/// Gets the summary positions.
		/// </summary>
		/// <value>The summary positions.</value>
		public ObservableCollection<SummaryPosition> SummaryPositions { get; } = new ObservableCollection<SummaryPosition>();

		/// <summary>
		/// Initializes a new instance of the <see cref="SummaryViewModel"/> class.
		/// </summary>
		public SummaryViewModel()
		{
			// The command checks whether a link can be built before it runs, so the button is
			// disabled for elements without a link.
			PartCommunityButton = new ButtonViewModel
			{
				Content = SummaryResource.PartCommunityButton_Content,
				Command = new DelegateCommand(OpenInPartCommunity, CanOpenInPartCommunity),
			};
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="SummaryViewModel"/> class.
		/// </summary>
		/// <param name="serviceProvider">The service provider.</param>
		public SummaryViewModel(IServiceProvider serviceProvider)
			: this()
		{
			m_serviceProvider = serviceProvider;
			// Replaces the empty collections from the initializers with the shared DialogModel
			// instances. These properties raise no change notification, so they must be set here,
			// before any binding reads them.
			SinglePositions = serviceProvider.GetService<DialogModel>().SinglePositions;
			SummaryPositions = serviceProvider.GetService<DialogModel>().SummaryPositions;
		}

		/// <summary>
		/// Gets or sets the ButtonViewModel of the PartCommunity button.
		/// </summary>
		/// <value>The part community button.</value>
		public ButtonViewModel PartCommunityButton
		{
			get { return m_partCommunityButton; }
			set
			{
				if (!ReferenceEquals(m_partCommunityButton, value))
				{
					m_partCommunityButton = value;
					this.firePropertyChangedEvent(m_partCommunityButtonArgs);
				}
			}
		}

		/// <summary>
		/// Checks whether there is a part community link for the specified object.
		/// </summary>
		/// <param name="parameter">The object to be checked.</param>
		/// <returns><c>true</c> if a link exits; otherwise, <c>false</c>.</returns>
		private bool CanOpenInPartCommunity(object parameter)
		{
			// A new factory is created on every check; a null element is passed on to IsValid as
			// it is.
			var element = GetDataElement(parameter);
			var factory = new PartCommunityLinkFactory();

			return factory.IsValid(element);
		}

		/// <summary>
		/// Opens the link to an object via the part community.
		/// </summary>
		/// <param name="parameter">The object to open.</param>
		private void OpenInPartCommunity(object parameter)
		{
			// A null element throws an exception here instead of building a URL.
			var element = GetDataElement(parameter).ThrowIfNull(nameof(parameter));
			var factory = new PartCommunityLinkFactory();

			var url = factory.GetUrl(element);

			// A URL that is empty or only white space is skipped, so the shell is never asked to
			// start it.
			if (!string.IsNullOrWhiteSpace(url))
			{
				Process.Start(url);
			}
		}

		/// <summary>
		/// The command parameter is taken as a GUID string. The method returns null when the
		/// parameter is null, when no database service is registered, or when the element is not an
		/// IHit2DataElement. When constructed without a service provider, the field is null and a
		/// non-null parameter throws an exception here.
		/// </summary>
		private IHit2DataElement GetDataElement(object parameter)
		{
			if (parameter != null)
			{
				var guid = parameter.ToString();
				var database = m_serviceProvider.GetService<IHitDataBase>();

				if (database != null)
				{
					return database.DataElementFactory.GetElement(guid) as IHit2DataElement;
				}
			}

			return null;
		}
	}
}
