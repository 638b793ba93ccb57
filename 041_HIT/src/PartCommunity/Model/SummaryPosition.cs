/*
 * One total per distinct Description, numbered from 1 in the order descriptions first appear.
 */
namespace HIT.PartCommunity.Model
{
	internal class SummaryPosition
	{
		public int Number { get; internal set; }
		public string Description { get; internal set; }
		public string OrderNumber { get; internal set; }
		public int TotalQuantity { get; internal set; }
	}
}
