/*
 * Adds a height-offset criterion to Hit2Filter. Its choices are rebuilt on a background worker
 * whenever the base restarts its workers for a database. The loader builds a fresh FilterCondition
 * over a fixed two-item list, carries over the old selection and enabled state when that item is
 * still offered, and swaps the new condition in on completion. Match ignores this criterion while
 * loading, when there is no condition, or when the condition is disabled; otherwise it also
 * requires HeightOffset to equal the view's current item.
 */
using System.ComponentModel;
using System.Windows.Data;
using HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Elements;
using HIT.PlugIn;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Filters
{
    public class HeightOffsetFilter : Hit2Filter
    {
        #region private fields

        private static readonly PropertyChangedEventArgs
            m_heightOffsetConditionArgs =
                LambdaHelper.CreatePropertyChangedArgs((HeightOffsetFilter o) => o.HeightOffsetCondition);

        private BackgroundWorker m_heightOffsetLoader;
        private FilterCondition m_heightOffsetCondition;
        #endregion

        #region Methods

        public HeightOffsetFilter()
        {
            m_heightOffsetLoader = createBackgroundWorker(OnHeightOffsetLoading, OnHeightOffsetLoaded);
        }

        public FilterCondition HeightOffsetCondition
        {
            get { return m_heightOffsetCondition; }
            set
            {
                if (!ReferenceEquals(value, m_heightOffsetCondition))
                {
                    // Unsubscribing keeps a discarded condition from still raising this filter's
                    // ConditionChanged.
                    if (m_heightOffsetCondition != null)
                        m_heightOffsetCondition.ConditionChanged -= OnHeightOffsetConditionChanged;
                    m_heightOffsetCondition = value;
                    if (m_heightOffsetCondition != null)
                        m_heightOffsetCondition.ConditionChanged += OnHeightOffsetConditionChanged;

                    firePropertyChangedEvent(m_heightOffsetConditionArgs);
                    // Swapping in a freshly loaded condition counts as a filter change, so
                    // listeners re-evaluate elements even when the selection carried over.
                    fireConditionChanged();
                }
            }
        }

        public override bool Match(Hit2Element element)
        {
            // Example: while the loader is busy, every element that passes base.Match passes, even
            // though a previous condition is still held.
            bool isMatched = m_heightOffsetLoader.IsBusy || HeightOffsetCondition == null || !HeightOffsetCondition.IsEnabled;
            if (!isMatched)
            {
                // Reached only when a condition has been loaded and is enabled.
                isMatched = Equals(element.HeightOffset, HeightOffsetCondition.View.CurrentItem);
            }
            return base.Match(element) && isMatched;
        }

        protected override void TryRestartWorkers(string database)
        {
            base.TryRestartWorkers(database);

            // A load already running is neither restarted nor cancelled, so a database change
            // during a load starts no second load.
            if (!m_heightOffsetLoader.IsBusy)
                m_heightOffsetLoader.RunWorkerAsync(new FilterConditionLoadArgs(database,
                                                                                m_heightOffsetCondition));
        }

        private void OnHeightOffsetLoading(object sender, DoWorkEventArgs e)
        {
            var worker = (BackgroundWorker) sender;
            var arg = (FilterConditionLoadArgs) e.Argument;

            string[] items = new[] {"OU", "OD"};
            // Cancellation is checked once, before the condition is built. A cancelled run leaves
            // Result unset, and the completion handler ignores it.
            e.Cancel = worker.CancellationPending;
            if (!e.Cancel)
            {
                var newCondition = new FilterCondition
                {
                    Header = PluginResource.HeightOffset,
                    View = CollectionViewSource.GetDefaultView(items)
                };
                // The old selection is restored only if it is still one of the items. Otherwise
                // the new condition stays disabled, so height offset stops filtering.
                if (newCondition.View.Contains(arg.CurrentItem))
                {
                    newCondition.View.MoveCurrentTo(arg.CurrentItem);
                    newCondition.IsEnabled = arg.IsEnabled;
                }
                e.Result = newCondition;
            }
        }

        private void OnHeightOffsetLoaded(object sender, RunWorkerCompletedEventArgs e)
        {
            // After a failed or cancelled load, the current condition stays in place.
            if (e.Error == null && !e.Cancelled)
            {
                HeightOffsetCondition = (FilterCondition) e.Result;
            }
        }

        private void OnHeightOffsetConditionChanged(object sender, System.EventArgs e)
        {
            fireConditionChanged();
        }
        #endregion
    }
}
