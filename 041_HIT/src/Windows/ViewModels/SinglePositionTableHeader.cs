using System;
using System.ComponentModel;
using FentaVan.Extensions;
using FentaVan.Windows.ViewModels;
using HIT.Resources;

namespace HIT.Windows.ViewModels
{
	/// <summary>
	/// Represents the header of the SinglePositionTable.
	/// </summary>
	/// <seealso cref="FentaVan.Windows.ViewModels.AbstractControlViewModel" />
	public class SinglePositionTableHeader : AbstractControlViewModel
	{
		/// <summary>
		/// All notification arguments are static and built once, then reused by every header
		/// instance.
		/// </summary>
		private static readonly PropertyChangedEventArgs m_tableArgs = EventExtensions.CreatePropertyChangedArgs<SinglePositionTableHeader>(o => o.Table);
		private static readonly PropertyChangedEventArgs m_numberArgs = EventExtensions.CreatePropertyChangedArgs<SinglePositionTableHeader>(o => o.Number);
		private static readonly PropertyChangedEventArgs m_positionArgs = EventExtensions.CreatePropertyChangedArgs<SinglePositionTableHeader>(o => o.Position);
		private static readonly PropertyChangedEventArgs m_descriptionArgs = EventExtensions.CreatePropertyChangedArgs<SinglePositionTableHeader>(o => o.Description);
		private static readonly PropertyChangedEventArgs m_orderNumberArgs = EventExtensions.CreatePropertyChangedArgs<SinglePositionTableHeader>(o => o.OrderNumber);
		private static readonly PropertyChangedEventArgs m_numberOfBalconiesArgs = EventExtensions.CreatePropertyChangedArgs<SinglePositionTableHeader>(o => o.NumberOfBalconies);
		private static readonly PropertyChangedEventArgs m_quantityPerItemArgs = EventExtensions.CreatePropertyChangedArgs<SinglePositionTableHeader>(o => o.QuantityPerItem);
		private static readonly PropertyChangedEventArgs m_partCommunityArgs = EventExtensions.CreatePropertyChangedArgs<SinglePositionTableHeader>(o => o.PartCommunity);
		/// <summary>
		/// Fields start as empty strings rather than null, so bindings read a string even before
		/// the constructor fills them in.
		/// </summary>
		private string m_table = string.Empty;
		private string m_number = string.Empty;
		private string m_position = string.Empty;
		private string m_description = string.Empty;
		private string m_orderNumber = string.Empty;
		private string m_numberOfBalconies = string.Empty;
		private string m_quantityPerItem = string.Empty;
		private string m_partCommunity = string.Empty;

		/// <summary>
		/// Initializes a new instance of the <see cref="SinglePositionTableHeader"/> class.
		/// </summary>
		public SinglePositionTableHeader()
		{
			// All captions come from the localized resources when the header is created. A later
			// change of culture does not update them unless the properties are set again.
			Table = SummaryResource.SingleTableName;
			Number = SummaryResource.SingleTableColumnName_Number;
			Position = SummaryResource.SingleTableColumnName_Position;
			Description = SummaryResource.SingleTableColumnName_Description;
			OrderNumber = SummaryResource.SingleTableColumnName_OrderNumber;
			NumberOfBalconies = SummaryResource.SingleTableColumnName_NumberOfBalconies;
			QuantityPerItem = SummaryResource.SingleTableColumnName_QuantityPerItem;
			PartCommunity = SummaryResource.SingleTableColumnName_PartCommunity;
		}

		/// <summary>
		/// Gets or sets the value of the Table column.
		/// </summary>
		/// <value>The table.</value>
		public string Table
		{
			get { return m_table; }
			set
			{
				// The comparison is ordinal and tolerates null, so setting null to null raises no
				// event.
				if (!string.Equals(m_table, value))
				{
					m_table = value;
					this.firePropertyChangedEvent(m_tableArgs);
				}
			}
		}

		/// <summary>
		/// Gets or sets the value of the Number column.
		/// </summary>
		/// <value>The number.</value>
		public string Number
		{
			get { return m_number; }
			set
			{
				if (!string.Equals(m_number, value))
				{
					m_number = value;
					this.firePropertyChangedEvent(m_numberArgs);
				}
			}
		}

		/// <summary>
		/// Gets or sets the value of the Position column.
		/// </summary>
		/// <value>The position.</value>
		public string Position
		{
			get { return m_position; }
			set
			{
				if (!string.Equals(m_position, value))
				{
					m_position = value;
					this.firePropertyChangedEvent(m_positionArgs);
				}
			}
		}

		/// <summary>
		/// Gets or sets the value of the Description column.
		/// </summary>
		/// <value>The description.</value>
		public string Description
		{
			get { return m_description; }
			set
			{
				if (!string.Equals(m_description, value))
				{
					m_description = value;
					this.firePropertyChangedEvent(m_descriptionArgs);
				}
			}
		}

		/// <summary>
		/// Gets or sets the value of the OrderNumber column.
		/// </summary>
		/// <value>The order number.</value>
		public string OrderNumber
		{
			get { return m_orderNumber; }
			set
			{
				if (!string.Equals(m_orderNumber, value))
				{
					m_orderNumber = value;
					this.firePropertyChangedEvent(m_orderNumberArgs);
				}
			}
		}

		/// <summary>
		/// Gets or sets the value of the NumberOfBalconie column.
		/// </summary>
		/// <value>The number of balconies.</value>
		public string NumberOfBalconies
		{
			get { return m_numberOfBalconies; }
			set
			{
				if (!string.Equals(m_numberOfBalconies, value))
				{
					m_numberOfBalconies = value;
					this.firePropertyChangedEvent(m_numberOfBalconiesArgs);
				}
			}
		}

		/// <summary>
		/// Gets or sets the value of the quatity per item column.
		/// </summary>
		/// <value>The quantity per item.</value>
		public string QuantityPerItem
		{
			get { return m_quantityPerItem; }
			set
			{
				if (!string.Equals(m_quantityPerItem, value))
				{
					m_quantityPerItem = value;
					this.firePropertyChangedEvent(m_quantityPerItemArgs);
				}
			}
		}
		/// <summary>
		/// Gets or sets the value of the part community column.
		/// </summary>
		/// <value>The part community.</value>
		public string PartCommunity
		{
			get { return m_partCommunity; }
			set
			{
				// Like every other column, it notifies only when the caption text actually
				// changes.
				if (!string.Equals(m_partCommunity, value))
				{
					m_partCommunity = value;
					this.firePropertyChangedEvent(m_partCommunityArgs);
				}
			}
		}
	}
}
