using System;
using System.ComponentModel;
using FentaVan.Extensions;
using FentaVan.Windows.ViewModels;
using HIT.Resources;

namespace HIT.Windows.ViewModels
{
	/// <summary>
	/// Represents the header of the SummaryPositionTable.
	/// </summary>
	/// <seealso cref="FentaVan.Windows.ViewModels.AbstractControlViewModel" />
	public class SummaryPositionTableHeader : AbstractControlViewModel
	{
		/// <summary>
		/// One static argument per column, so every change of a caption reuses the same event
		/// argument object.
		/// </summary>
		private static readonly PropertyChangedEventArgs m_tableArgs = EventExtensions.CreatePropertyChangedArgs<SummaryPositionTableHeader>(o => o.Table);
		private static readonly PropertyChangedEventArgs m_numberArgs = EventExtensions.CreatePropertyChangedArgs<SummaryPositionTableHeader>(o => o.Number);
		private static readonly PropertyChangedEventArgs m_descriptionArgs = EventExtensions.CreatePropertyChangedArgs<SummaryPositionTableHeader>(o => o.Description);
		private static readonly PropertyChangedEventArgs m_orderNumberArgs = EventExtensions.CreatePropertyChangedArgs<SummaryPositionTableHeader>(o => o.OrderNumber);
		private static readonly PropertyChangedEventArgs m_totalQuantityArgs = EventExtensions.CreatePropertyChangedArgs<SummaryPositionTableHeader>(o => o.TotalQuantity);
		private static readonly PropertyChangedEventArgs m_partCommunityArgs = EventExtensions.CreatePropertyChangedArgs<SummaryPositionTableHeader>(o => o.PartCommunity);
		/// <summary>
		/// Empty strings are the starting value, so a binding never receives null before the
		/// resource values are assigned.
		/// </summary>
		private string m_table = string.Empty;
		private string m_number = string.Empty;
		private string m_description = string.Empty;
		private string m_orderNumber = string.Empty;
		private string m_totalQuantity = string.Empty;
		private string m_partCommunity = string.Empty;

		/// <summary>
		/// Initializes a new instance of the <see cref="SummaryPositionTableHeader"/> class.
		/// </summary>
		public SummaryPositionTableHeader()
		{
			// Captions are read from the summary table resources, separately from those of the
			// single position table.
			Table = SummaryResource.SummaryTableName;
			Number = SummaryResource.SummaryTableColumnName_Number;
			Description = SummaryResource.SummaryTableColumnName_Description;
			OrderNumber = SummaryResource.SummaryTableColumnName_OrderNumber;
			TotalQuantity = SummaryResource.SummaryTableColumnName_TotalQuantity;
			PartCommunity = SummaryResource.SummaryTableColumnName_PartCommunity;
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
				// Each setter raises the event only when the text differs, using an ordinal
				// comparison that allows null.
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
		/// Gets or sets the value of the TotalQuantity column.
		/// </summary>
		/// <value>The total quantity.</value>
		public string TotalQuantity
		{
			get { return m_totalQuantity; }
			set
			{
				if (!string.Equals(m_totalQuantity, value))
				{
					m_totalQuantity = value;
					this.firePropertyChangedEvent(m_totalQuantityArgs);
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
				if (!string.Equals(m_partCommunity, value))
				{
					m_partCommunity = value;
					this.firePropertyChangedEvent(m_partCommunityArgs);
				}
			}
		}
	}
}
