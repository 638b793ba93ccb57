/*
 * Keeps two derived tables in step with a list of HitPosition entries. Whenever Positions changes,
 * every element of every position becomes one numbered SinglePosition row, and those rows are then
 * grouped by Description into numbered SummaryPosition totals. Both output collections are rebuilt
 * from scratch on each change.
 */
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.Linq;
using HIT.Project;

namespace HIT.PartCommunity.Model
{
	internal class DialogModel
	{
		public DialogModel()
		{
			// The handler watches only Positions itself, so editing a property of a HitPosition
			// already in the list raises no CollectionChanged and does not rebuild the tables.
			CollectionChangedEventManager.AddHandler(Positions, OnPositionsChanged);
		}

		public ObservableCollection<HitPosition> Positions { get; } = new ObservableCollection<HitPosition>();

		public ObservableCollection<SinglePosition> SinglePositions { get; } = new ObservableCollection<SinglePosition>();

		public ObservableCollection<SummaryPosition> SummaryPositions { get; } = new ObservableCollection<SummaryPosition>();

		private void OnPositionsChanged(object sender, NotifyCollectionChangedEventArgs args)
		{
			var singlePositions = new System.Collections.Generic.List<SinglePosition>();
			var summaryPositions = new System.Collections.Generic.List<SummaryPosition>();

			foreach (var balconyPosition in this.Positions)
			{
				foreach (var balconyItem in balconyPosition.Results.PosElementList)
				{
					singlePositions.Add(new SinglePosition
					{
						Number = singlePositions.Count + 1,
						Position = balconyPosition.Name,
						Description = balconyItem.Type,
						OrderNumber = balconyItem.ArticleNumber,
						NumberOfBalconies = balconyPosition.Count,
						QuantityPerItem = balconyItem.Count
					});
				}
			}

			// Groups keep the order in which each Description first appears. Single() throws if
			// one Description carries two different order numbers. For a group with rows of 3
			// balconies × 2 items and 1 × 4, the total is 10.
			foreach (var summedPosition in singlePositions.ToLookup(p => p.Description, p => p))
			{
				summaryPositions.Add(new SummaryPosition
				{
					Number = summaryPositions.Count + 1,
					Description = summedPosition.Key,
					OrderNumber = summedPosition.Select(e => e.OrderNumber).Distinct().Single(),
					TotalQuantity = summedPosition.Sum(p => p.NumberOfBalconies*p.QuantityPerItem)
				});
			}

            // Clear and then Add one row at a time, rather than replacing the collection, so
            // bindings to the existing instances stay valid.
            this.SinglePositions.Clear();
            singlePositions.ForEach(this.SinglePositions.Add);

            this.SummaryPositions.Clear();
            summaryPositions.ForEach(this.SummaryPositions.Add);
		}
	}
}
