/*
 * Supplies a fixed catalogue of "HIT-SC" elements to a view model whose base class runs the
 * loading on a BackgroundWorker. The constructor sets the header text and filter, and
 * createElements returns a CollectionViewSource set up to produce Hit2CollectionView views.
 * OnElementsLoading runs on the worker, builds the element list from literals through GetElements
 * and passes it on in DoWorkEventArgs.Result. OnElementsLoaded hands that outcome to the base
 * handler first and then, only after a load that neither failed nor was cancelled, turns off
 * ReRunOnDatabaseChange.
 */
using System.Collections.Generic;
using System.Windows.Data;

using HIT.Contract;

using HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Elements;
using HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Filters;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Views
{
	//-------------------------------------------------------------------
	/// <summary>
    /// HitScElement
    /// </summary>
	internal sealed class HitScElementViewModel : Hit2ElementViewModel
	{
		//......................................................
        /// <summary>
        /// HitScElementViewModel
        /// </summary>
        public HitScElementViewModel()
        {
            // The header is a fixed literal and does not depend on which elements the list ends up
            // holding.
            Header = "HIT-SC";
            // Each view model gets its own HitScFilter instance, so two instances never filter
            // through the same object.
            Filter = new HitScFilter();
        }
		//......................................................
		protected override CollectionViewSource createElements()
		{
			var result = new CollectionViewSource();
			//Tell the CollectionViewSource what type of ICollectionView you want.
			((System.ComponentModel.ISupportInitialize)(result)).BeginInit();
			// CollectionViewType is init-only on CollectionViewSource, and WPF throws
			// InvalidOperationException if it changes outside a BeginInit/EndInit pair, so the
			// assignment must stay between the two ISupportInitialize calls around it.
			result.CollectionViewType = typeof(Hit2CollectionView);
			((System.ComponentModel.ISupportInitialize)(result)).EndInit();
			// No Source collection is assigned here, so the returned object holds only the view
			// type setting.
			return result;
		}
		//......................................................
		protected override void OnElementsLoading(object sender, System.ComponentModel.DoWorkEventArgs e)
		{
			// The cast assumes this handler is attached only to a BackgroundWorker's DoWork event,
			// and any other sender makes it throw InvalidCastException.
			var bw					= (System.ComponentModel.BackgroundWorker)sender;
			// The tracer is built around this worker, so the progress values set on it below
			// belong to this run.
			var tracer				= new AbstractBackgroundElementLoader.AutoNotifyPercent(bw);
			// Starting at 0 and ending at 100 brackets the work with no steps in between, because
			// the whole list is built in a single call.
			tracer.ProgressPercent	= 0;
			// Copying CancellationPending into e.Cancel makes the completed handler see Cancelled
			// as true, and in that case reading its Result throws instead of returning a value.
			e.Cancel				= bw.CancellationPending;
			if(!e.Cancel)
			{
				// A result is produced only when no cancellation was pending, and BackgroundWorker
				// passes this value on as RunWorkerCompletedEventArgs.Result. If GetElements
				// throws, the worker reports the exception through e.Error and the line setting
				// 100 percent is skipped.
				e.Result			= GetElements();
			}
			// This line runs on both the cancelled and the completed path, so a cancelled run
			// still reports 100 percent.
			tracer.ProgressPercent	= 100;
		}
		//......................................................
		private List<IHitElementWrapper> GetElements()
		{
			// Builds 120 entries in six blocks. The HIT-HP SDV and HIT-SP SDV blocks hold 30
			// entries each, from five name stems times six trailing values of 18 to 28 in steps of
			// 2. The HIT-HP SMV and HIT-SP SMV blocks hold 12 each, from two stems times six
			// values. The HIT-HP SZV and HIT-SP SZV blocks hold 18 each, from three stems times
			// six values. No name repeats, every entry passes null as its second argument, and
			// every call returns a new list.
			return new List<IHitElementWrapper>()
			{
				HitElementWrapper.Create("HIT-HP SDV-2M16-0208-18", null),
				HitElementWrapper.Create("HIT-HP SDV-2M16-0210-18", null),
				HitElementWrapper.Create("HIT-HP SDV-2M22-0208-18", null),
				HitElementWrapper.Create("HIT-HP SDV-2M22-0210-18", null),
				HitElementWrapper.Create("HIT-HP SDV-2M22-0212-18", null),

				HitElementWrapper.Create("HIT-HP SDV-2M16-0208-20", null),
				HitElementWrapper.Create("HIT-HP SDV-2M16-0210-20", null),
				HitElementWrapper.Create("HIT-HP SDV-2M22-0208-20", null),
				HitElementWrapper.Create("HIT-HP SDV-2M22-0210-20", null),
				HitElementWrapper.Create("HIT-HP SDV-2M22-0212-20", null),

				HitElementWrapper.Create("HIT-HP SDV-2M16-0208-22", null),
				HitElementWrapper.Create("HIT-HP SDV-2M16-0210-22", null),
				HitElementWrapper.Create("HIT-HP SDV-2M22-0208-22", null),
				HitElementWrapper.Create("HIT-HP SDV-2M22-0210-22", null),
				HitElementWrapper.Create("HIT-HP SDV-2M22-0212-22", null),

				HitElementWrapper.Create("HIT-HP SDV-2M16-0208-24", null),
				HitElementWrapper.Create("HIT-HP SDV-2M16-0210-24", null),
				HitElementWrapper.Create("HIT-HP SDV-2M22-0208-24", null),
				HitElementWrapper.Create("HIT-HP SDV-2M22-0210-24", null),
				HitElementWrapper.Create("HIT-HP SDV-2M22-0212-24", null),

				HitElementWrapper.Create("HIT-HP SDV-2M16-0208-26", null),
				HitElementWrapper.Create("HIT-HP SDV-2M16-0210-26", null),
				HitElementWrapper.Create("HIT-HP SDV-2M22-0208-26", null),
				HitElementWrapper.Create("HIT-HP SDV-2M22-0210-26", null),
				HitElementWrapper.Create("HIT-HP SDV-2M22-0212-26", null),

				HitElementWrapper.Create("HIT-HP SDV-2M16-0208-28", null),
				HitElementWrapper.Create("HIT-HP SDV-2M16-0210-28", null),
				HitElementWrapper.Create("HIT-HP SDV-2M22-0208-28", null),
				HitElementWrapper.Create("HIT-HP SDV-2M22-0210-28", null),
				HitElementWrapper.Create("HIT-HP SDV-2M22-0212-28", null),

				HitElementWrapper.Create("HIT-SP SDV-2M16-0208-18", null),
				HitElementWrapper.Create("HIT-SP SDV-2M16-0210-18", null),
				HitElementWrapper.Create("HIT-SP SDV-2M22-0208-18", null),
				HitElementWrapper.Create("HIT-SP SDV-2M22-0210-18", null),
				HitElementWrapper.Create("HIT-SP SDV-2M22-0212-18", null),

				HitElementWrapper.Create("HIT-SP SDV-2M16-0208-20", null),
				HitElementWrapper.Create("HIT-SP SDV-2M16-0210-20", null),
				HitElementWrapper.Create("HIT-SP SDV-2M22-0208-20", null),
				HitElementWrapper.Create("HIT-SP SDV-2M22-0210-20", null),
				HitElementWrapper.Create("HIT-SP SDV-2M22-0212-20", null),

				HitElementWrapper.Create("HIT-SP SDV-2M16-0208-22", null),
				HitElementWrapper.Create("HIT-SP SDV-2M16-0210-22", null),
				HitElementWrapper.Create("HIT-SP SDV-2M22-0208-22", null),
				HitElementWrapper.Create("HIT-SP SDV-2M22-0210-22", null),
				HitElementWrapper.Create("HIT-SP SDV-2M22-0212-22", null),

				HitElementWrapper.Create("HIT-SP SDV-2M16-0208-24", null),
				HitElementWrapper.Create("HIT-SP SDV-2M16-0210-24", null),
				HitElementWrapper.Create("HIT-SP SDV-2M22-0208-24", null),
				HitElementWrapper.Create("HIT-SP SDV-2M22-0210-24", null),
				HitElementWrapper.Create("HIT-SP SDV-2M22-0212-24", null),

				HitElementWrapper.Create("HIT-SP SDV-2M16-0208-26", null),
				HitElementWrapper.Create("HIT-SP SDV-2M16-0210-26", null),
				HitElementWrapper.Create("HIT-SP SDV-2M22-0208-26", null),
				HitElementWrapper.Create("HIT-SP SDV-2M22-0210-26", null),
				HitElementWrapper.Create("HIT-SP SDV-2M22-0212-26", null),

				HitElementWrapper.Create("HIT-SP SDV-2M16-0208-28", null),
				HitElementWrapper.Create("HIT-SP SDV-2M16-0210-28", null),
				HitElementWrapper.Create("HIT-SP SDV-2M22-0208-28", null),
				HitElementWrapper.Create("HIT-SP SDV-2M22-0210-28", null),
				HitElementWrapper.Create("HIT-SP SDV-2M22-0212-28", null),

				HitElementWrapper.Create("HIT-HP SMV-2M16-0208-18", null),
				HitElementWrapper.Create("HIT-HP SMV-2M16-0210-18", null),

				HitElementWrapper.Create("HIT-HP SMV-2M16-0208-20", null),
				HitElementWrapper.Create("HIT-HP SMV-2M16-0210-20", null),

				HitElementWrapper.Create("HIT-HP SMV-2M16-0208-22", null),
				HitElementWrapper.Create("HIT-HP SMV-2M16-0210-22", null),

				HitElementWrapper.Create("HIT-HP SMV-2M16-0208-24", null),
				HitElementWrapper.Create("HIT-HP SMV-2M16-0210-24", null),

				HitElementWrapper.Create("HIT-HP SMV-2M16-0208-26", null),
				HitElementWrapper.Create("HIT-HP SMV-2M16-0210-26", null),

				HitElementWrapper.Create("HIT-HP SMV-2M16-0208-28", null),
				HitElementWrapper.Create("HIT-HP SMV-2M16-0210-28", null),

				HitElementWrapper.Create("HIT-SP SMV-2M16-0208-18", null),
				HitElementWrapper.Create("HIT-SP SMV-2M16-0210-18", null),

				HitElementWrapper.Create("HIT-SP SMV-2M16-0208-20", null),
				HitElementWrapper.Create("HIT-SP SMV-2M16-0210-20", null),

				HitElementWrapper.Create("HIT-SP SMV-2M16-0208-22", null),
				HitElementWrapper.Create("HIT-SP SMV-2M16-0210-22", null),

				HitElementWrapper.Create("HIT-SP SMV-2M16-0208-24", null),
				HitElementWrapper.Create("HIT-SP SMV-2M16-0210-24", null),

				HitElementWrapper.Create("HIT-SP SMV-2M16-0208-26", null),
				HitElementWrapper.Create("HIT-SP SMV-2M16-0210-26", null),

				HitElementWrapper.Create("HIT-SP SMV-2M16-0208-28", null),
				HitElementWrapper.Create("HIT-SP SMV-2M16-0210-28", null),

				HitElementWrapper.Create("HIT-HP SZV-0208-18", null),
				HitElementWrapper.Create("HIT-HP SZV-0210-18", null),
				HitElementWrapper.Create("HIT-HP SZV-0212-18", null),

				HitElementWrapper.Create("HIT-HP SZV-0208-20", null),
				HitElementWrapper.Create("HIT-HP SZV-0210-20", null),
				HitElementWrapper.Create("HIT-HP SZV-0212-20", null),

				HitElementWrapper.Create("HIT-HP SZV-0208-22", null),
				HitElementWrapper.Create("HIT-HP SZV-0210-22", null),
				HitElementWrapper.Create("HIT-HP SZV-0212-22", null),

				HitElementWrapper.Create("HIT-HP SZV-0208-24", null),
				HitElementWrapper.Create("HIT-HP SZV-0210-24", null),
				HitElementWrapper.Create("HIT-HP SZV-0212-24", null),

				HitElementWrapper.Create("HIT-HP SZV-0208-26", null),
				HitElementWrapper.Create("HIT-HP SZV-0210-26", null),
				HitElementWrapper.Create("HIT-HP SZV-0212-26", null),

				HitElementWrapper.Create("HIT-HP SZV-0208-28", null),
				HitElementWrapper.Create("HIT-HP SZV-0210-28", null),
				HitElementWrapper.Create("HIT-HP SZV-0212-28", null),

				HitElementWrapper.Create("HIT-SP SZV-0208-18", null),
				HitElementWrapper.Create("HIT-SP SZV-0210-18", null),
				HitElementWrapper.Create("HIT-SP SZV-0212-18", null),

				HitElementWrapper.Create("HIT-SP SZV-0208-20", null),
				HitElementWrapper.Create("HIT-SP SZV-0210-20", null),
				HitElementWrapper.Create("HIT-SP SZV-0212-20", null),

				HitElementWrapper.Create("HIT-SP SZV-0208-22", null),
				HitElementWrapper.Create("HIT-SP SZV-0210-22", null),
				HitElementWrapper.Create("HIT-SP SZV-0212-22", null),

				HitElementWrapper.Create("HIT-SP SZV-0208-24", null),
				HitElementWrapper.Create("HIT-SP SZV-0210-24", null),
				HitElementWrapper.Create("HIT-SP SZV-0212-24", null),

				HitElementWrapper.Create("HIT-SP SZV-0208-26", null),
				HitElementWrapper.Create("HIT-SP SZV-0210-26", null),
				HitElementWrapper.Create("HIT-SP SZV-0212-26", null),

				HitElementWrapper.Create("HIT-SP SZV-0208-28", null),
				HitElementWrapper.Create("HIT-SP SZV-0210-28", null),
				HitElementWrapper.Create("HIT-SP SZV-0212-28", null),

			};
		}
		//......................................................
		protected override void OnElementsLoaded(object sender, System.ComponentModel.RunWorkerCompletedEventArgs e)
		{
			// The base handler runs first, so it still sees ReRunOnDatabaseChange at its earlier
			// value.
			base.OnElementsLoaded(sender, e);
			// A null Error combined with a false Cancelled means GetElements finished and the
			// worker's Result holds the list.
			if(e.Error == null && !e.Cancelled)
			{
				// The flag is cleared only on success, so a failed or cancelled load leaves it as
				// it was. The list itself comes entirely from literals and reads nothing from a
				// database.
				ReRunOnDatabaseChange	= false;
			}
		}
		//......................................................
	}
	//-------------------------------------------------------------------
}
