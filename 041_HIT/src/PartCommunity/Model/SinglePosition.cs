/*
 * One row per element of each position; Number is its 1-based index, and NumberOfBalconies times
 * QuantityPerItem gives its share.
 */
namespace HIT.PartCommunity.Model
{
	internal class SinglePosition
	{
		public int Number { get; internal set; }
		public string Position { get; internal set; }
		public string Description { get; internal set; }
		public string OrderNumber { get; internal set; }
		public int NumberOfBalconies { get; internal set; }
		public int QuantityPerItem { get; internal set; }
	}
}
