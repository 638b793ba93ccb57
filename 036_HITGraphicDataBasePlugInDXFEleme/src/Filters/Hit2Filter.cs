/*
 * Filters Hit2Element items by up to seven criteria: X-type visibility, main type, insulating
 * width, load range, height, length and a regular expression on the name. Setting DataBase starts
 * five BackgroundWorkers, one per condition. Three of them query the database and two build fixed
 * value lists. Each completion handler assigns its new condition through the matching property
 * setter, which moves the ConditionChanged subscription to the new object and raises
 * PropertyChanged and then ConditionChanged. Match combines every criterion with AND, and counts
 * as passed any criterion whose loader is still running or whose condition is disabled.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Linq.Expressions;
using System.Text.RegularExpressions;
using System.Windows.Data;

using HIT.Data;
using HIT.Data.Conversation;
using HIT.Data.Elements;
using HIT.Data.Elements.Poco;
using HIT.Contract;

using FentaVan.Extensions;
using FentaVan.WPF.Controls;

using SellaVia.Common;
using SellaVia.DataBase;
using SellaVia.Measurement;

using Hardcodet.Util.Dependencies;

using HIT.PlugIn;

using Hit2Element = HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Elements.Hit2Element;
using HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Elements;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Filters
{
    /// <summary>
    /// Hit2元件筛选器, 用于显示Hit2元件筛选器属性.
    /// </summary>
    public class Hit2Filter : AbstractHitFilter<Hit2Element>
    {
        #region Fields

        /// <summary>
        /// Last database name accepted by the DataBase setter; assigning the same name again does
        /// not restart the loaders.
        /// </summary>
        private string m_dataBase;
        /// <summary>
        /// When true, Match admits only X-type main types and the dd, ddl and dvl types. When
        /// false, it admits only types without an "x". MainTypeConditionFilter also reads it to
        /// decide which entries the main-type view lists.
        /// </summary>
        private bool m_isXenabled = false;
        /// <summary>
        /// One worker per loadable condition. Match reads each worker's IsBusy to skip a criterion
        /// while its condition is being rebuilt.
        /// </summary>
        private BackgroundWorker m_mainTypeLoader;
        private BackgroundWorker m_insulatingWidthLoader;
        private BackgroundWorker m_loadRangeLoader;
        private BackgroundWorker m_heightLoader;
        private BackgroundWorker m_lengthLoader;

        /// <summary>
        /// PropertyChanged arguments built once per type and reused by every raise, so the setters
        /// do not build a new args object each time.
        /// </summary>
        private static readonly PropertyChangedEventArgs m_mainTypeConditionArgs =
            LambdaHelper.CreatePropertyChangedArgs<Hit2Filter>(o => o.MainTypeCondition);

        private static readonly PropertyChangedEventArgs m_insulatingWidthConditionArgs =
            LambdaHelper.CreatePropertyChangedArgs<Hit2Filter>(o => o.InsulatingWidthCondition);

        private static readonly PropertyChangedEventArgs m_loadRangeConditionArgs =
            LambdaHelper.CreatePropertyChangedArgs<Hit2Filter>(o => o.LoadRangeCondition);

        private static readonly PropertyChangedEventArgs m_heightConditionArgs =
            LambdaHelper.CreatePropertyChangedArgs<Hit2Filter>(o => o.HeightCondition);

        private static readonly PropertyChangedEventArgs m_lengthConditionArgs =
            LambdaHelper.CreatePropertyChangedArgs<Hit2Filter>(o => o.LengthCondition);

        private static readonly PropertyChangedEventArgs m_RegExConditionArgs =
            LambdaHelper.CreatePropertyChangedArgs<Hit2Filter>(o => o.RegExCondition);

        /// <summary>
        /// The current conditions. Each one is swapped whole by its setter, usually from a loader's
        /// completion handler, rather than being changed in place.
        /// </summary>
        private FilterCondition m_mainTypeCondition;
        private FilterCondition m_insulatingWidthCondition;
        private FilterCondition m_loadRangeCondition;
        private LinearFilterCondition m_heightCondition;
        private LinearFilterCondition m_lengthCondition;
        private FilterRegExCondition m_RegExCondition;

        #endregion

        #region Private Bindings

        /// <summary>
        /// Held in a field so the one-way unit bindings stay referenced for as long as the filter
        /// lives.
        /// </summary>
        private readonly List<LambdaBinding> m_bindings;

        #endregion

        #region Constructors

        /// <summary>
        /// 构造函数.
        /// </summary>
        public Hit2Filter()
        {
            m_bindings = new List<LambdaBinding>();
            // Pushes LinearUnit one way into the height and length conditions so they show values
            // in the chosen unit. Match still compares in millimetres.
            m_bindings.Add(LambdaBinding.BindOneWay<MeasurementUnit<Linear>>(
                () => LinearUnit,
                () => HeightCondition.Unit));
            m_bindings.Add(LambdaBinding.BindOneWay<MeasurementUnit<Linear>>(
                () => LinearUnit,
                () => LengthCondition.Unit));

            // Set after the bindings exist. The height and length setters also copy LinearUnit
            // into any condition assigned later.
            LinearUnit = Linear.mm;

            // The workers are only created here. The first load starts when DataBase is first set
            // to a value different from the stored one.
            m_mainTypeLoader = createBackgroundWorker(OnMainTypeLoading, OnMainTypeLoaded);
            m_insulatingWidthLoader = createBackgroundWorker(OnInsulatingWidthLoading, OnInsulatingWidthLoaded);
            m_loadRangeLoader = createBackgroundWorker(OnLoadRangeLoading, OnLoadRangeLoaded);
            m_heightLoader = createBackgroundWorker(OnHeightLoading, OnHeightLoaded);
            m_lengthLoader = createBackgroundWorker(OnLengthLoading, OnLengthLoaded);

            // Created at construction, unlike the other conditions, which arrive from the loaders.
            RegExCondition = new FilterRegExCondition();
        }

        #endregion

        #region IHitFilter Members

        /// <summary>
        /// 获取或设置筛选属性值所对应的数据库.
        /// </summary>
        public override string DataBase
        {
            // TryRestartWorkers receives the new name before m_dataBase is updated, so the loaders
            // always get the value being assigned.
            set
            {
                if (!string.Equals(m_dataBase, value))
                {
                    TryRestartWorkers(value);
                    m_dataBase = value;
                }
            }
        }

        /// <summary>
        /// 访问或修改是否显示X元件.
        /// </summary>
        public override bool IsXEnabled
        {
            get { return m_isXenabled; }
            set
            {
                if (!object.Equals(m_isXenabled, value))
                {
                    m_isXenabled = value;

                    // Refreshing the view makes it run MainTypeConditionFilter again, so the
                    // selectable main types follow the new X setting.
                    if (this.m_mainTypeCondition != null && this.m_mainTypeCondition.View != null)
                    {
                        this.m_mainTypeCondition.View.Refresh();
                    }

                    fireConditionChanged();
                }
            }
        }

        /// <summary>
        /// 获取或设置元件主型筛选属性值.
        /// </summary>
        public FilterCondition MainTypeCondition
        {
            get { return m_mainTypeCondition; }
            set
            {
                // Reference comparison, so assigning the same instance again raises no events.
                if (value != m_mainTypeCondition)
                {
                    if (m_mainTypeCondition != null)
                    {
                        m_mainTypeCondition.ConditionChanged -= OnMainTypeConditionChanged;

                        if (m_mainTypeCondition.View != null)
                        {
                            // Detaches the filter from the old view so that view stops depending
                            // on this filter's IsXEnabled.
                            m_mainTypeCondition.View.Filter = null;
                        }
                    }

                    m_mainTypeCondition = value;

                    if (m_mainTypeCondition != null)
                    {
                        m_mainTypeCondition.ConditionChanged += OnMainTypeConditionChanged;

                        if (m_mainTypeCondition.View != null)
                        {
                            // The new view lists only main types allowed by the current X setting.
                            m_mainTypeCondition.View.Filter = MainTypeConditionFilter;
                        }
                    }

                    // PropertyChanged is raised before ConditionChanged, so listeners that re-run
                    // Match see the new condition already bound.
                    firePropertyChangedEvent(m_mainTypeConditionArgs);
                    fireConditionChanged();
                }
            }
        }

        /// <summary>
        /// 获取或设置绝缘宽度筛选属性值.
        /// </summary>
        public FilterCondition InsulatingWidthCondition
        {
            get { return m_insulatingWidthCondition; }
            set
            {
                if (value != m_insulatingWidthCondition)
                {
                    if (m_insulatingWidthCondition != null)
                    {
                        m_insulatingWidthCondition.ConditionChanged -= OnInsulatingWidthConditionChanged;
                    }

                    m_insulatingWidthCondition = value;

                    if (m_insulatingWidthCondition != null)
                    {
                        m_insulatingWidthCondition.ConditionChanged += OnInsulatingWidthConditionChanged;
                    }

                    firePropertyChangedEvent(m_insulatingWidthConditionArgs);
                    fireConditionChanged();
                }
            }
        }

        /// <summary>
        /// 获取或设置负荷范围筛选属性值.
        /// </summary>
        public FilterCondition LoadRangeCondition
        {
            get { return m_loadRangeCondition; }
            set
            {
                if (value != m_loadRangeCondition)
                {
                    if (m_loadRangeCondition != null)
                    {
                        m_loadRangeCondition.ConditionChanged -= OnLoadRangeConditionChanged;
                    }

                    m_loadRangeCondition = value;

                    if (m_loadRangeCondition != null)
                    {
                        m_loadRangeCondition.ConditionChanged += OnLoadRangeConditionChanged;
                    }

                    firePropertyChangedEvent(m_loadRangeConditionArgs);
                    fireConditionChanged();
                }
            }
        }

        /// <summary>
        /// 获取或设置元件总高度筛选属性值.
        /// </summary>
        public LinearFilterCondition HeightCondition
        {
            get { return m_heightCondition; }
            set
            {
                if (value != m_heightCondition)
                {
                    if (m_heightCondition != null)
                    {
                        m_heightCondition.ConditionChanged -= OnHeightConditionChanged;
                    }

                    m_heightCondition = value;

                    if (m_heightCondition != null)
                    {
                        m_heightCondition.ConditionChanged += OnHeightConditionChanged;
                        // A new condition takes the current unit at once, without waiting for the
                        // binding.
                        m_heightCondition.Unit = LinearUnit;
                    }

                    firePropertyChangedEvent(m_heightConditionArgs);
                    fireConditionChanged();
                }
            }
        }

        /// <summary>
        /// 获取或设置元件总长度筛选属性值.
        /// </summary>
        public LinearFilterCondition LengthCondition
        {
            get { return m_lengthCondition; }
            set
            {
                if (value != m_lengthCondition)
                {
                    if (m_lengthCondition != null)
                    {
                        m_lengthCondition.ConditionChanged -= OnLengthConditionChanged;
                    }

                    m_lengthCondition = value;

                    if (m_lengthCondition != null)
                    {
                        m_lengthCondition.ConditionChanged += OnLengthConditionChanged;
                        m_lengthCondition.Unit = LinearUnit;
                    }

                    firePropertyChangedEvent(m_lengthConditionArgs);
                    fireConditionChanged();
                }
            }
        }

        /// <summary>
        /// 获取或设置正则表达式筛选属性.
        /// </summary>
        public FilterRegExCondition RegExCondition
        {
            get { return m_RegExCondition; }
            set
            {
                if (value != m_RegExCondition)
                {
                    if (m_RegExCondition != null)
                    {
                        m_RegExCondition.ConditionChanged -= OnRegExConditionChanged;
                    }

                    m_RegExCondition = value;

                    if (m_RegExCondition != null)
                    {
                        m_RegExCondition.ConditionChanged += OnRegExConditionChanged;
                    }

                    firePropertyChangedEvent(m_RegExConditionArgs);
                    fireConditionChanged();
                }
            }
        }

        /// <summary>
        /// 检验元件是否符合筛选条件.
        /// </summary>
        /// <param name="element">待检验的元件.</param>
        /// <returns>true, 符合筛选; false, 否则.</returns>
        public override bool Match(Hit2Element element)
        {
            // Worked example: with IsXEnabled false, "MVX" lowers to "mvx", which contains "x", so
            // it fails. With IsXEnabled true, "DDL" lowers to "ddl" and passes, while "MV" fails.
            var matchMainType = IsXEnabled ?
                element.MainType.ToLower().Contains("x") || element.MainType.ToLower() == "dd"
                    || element.MainType.ToLower() == "ddl" || element.MainType.ToLower() == "dvl" :
                !element.MainType.ToLower().Contains("x");

            // A disabled, missing or still-loading main-type condition does not narrow the result.
            var matchedMainType = m_mainTypeLoader.IsBusy || MainTypeCondition == null || !MainTypeCondition.IsEnabled;
            if (!matchedMainType)
            {
                // Exact, case-sensitive comparison of the element's string against the selected
                // view item.
                matchedMainType = object.Equals(element.MainType, MainTypeCondition.SelectedItem);
            }

            var matchedInsulatingWidth = m_insulatingWidthLoader.IsBusy || InsulatingWidthCondition == null || !InsulatingWidthCondition.IsEnabled;
            if (!matchedInsulatingWidth)
            {
                // The selected item is compared as an object, so an enabled condition with no
                // selection matches no element.
                matchedInsulatingWidth = Equals(element.InsulatingWidth, InsulatingWidthCondition.SelectedItem);
            }

            // Unlike the two checks above, this one reads LoadRangeCondition without a null test.
            var matchedLoadRange = m_loadRangeLoader.IsBusy || !LoadRangeCondition.IsEnabled;
            if (!matchedLoadRange)
            {
                matchedLoadRange = object.Equals(element.LoadRange, LoadRangeCondition.SelectedItem);
            }

            var matchedHeight = m_heightLoader.IsBusy || !HeightCondition.IsEnabled;
            if (!matchedHeight)
            {
                // The selected measurement is read in millimetres, so a selection of 16 cm matches
                // only an element whose Height equals 160 exactly.
                matchedHeight = element.Height == HeightCondition.SelectedItem.get_Value(Linear.mm);
            }

            var matchedLength = m_lengthLoader.IsBusy || !LengthCondition.IsEnabled;
            if (!matchedLength)
            {
                // The length choices are created in millimetres, so the selected value is compared
                // directly against element.Length.
                matchedLength = element.Length == LengthCondition.SelectedItem.get_Value(Linear.mm);
            }

            // If the regex condition is enabled but its pattern is not valid, matchedRegEx stays
            // false and no element matches.
            var matchedRegEx = !RegExCondition.IsEnabled;
            if (!matchedRegEx && RegExCondition.IsFilterValid)
            {
                // Regex.IsMatch is case-sensitive by default and unanchored, so the pattern may
                // match anywhere in the name.
                matchedRegEx = Regex.IsMatch(element.Name, RegExCondition.RegExPattern);
            }

            return matchMainType && matchedMainType && matchedInsulatingWidth
                && matchedLoadRange && matchedHeight && matchedLength && matchedRegEx;
        }

        #endregion

        #region Private Event Handlers

        /// <summary>
        /// Each of these handlers forwards a change inside one condition as a ConditionChanged of
        /// the whole filter, so listeners can re-run Match.
        /// </summary>
        private void OnMainTypeConditionChanged(object sender, EventArgs e)
        {
            fireConditionChanged();
        }

        private void OnInsulatingWidthConditionChanged(object sender, EventArgs e)
        {
            fireConditionChanged();
        }

        private void OnLoadRangeConditionChanged(object sender, EventArgs e)
        {
            fireConditionChanged();
        }

        private void OnHeightConditionChanged(object sender, EventArgs e)
        {
            fireConditionChanged();
        }

        private void OnLengthConditionChanged(object sender, EventArgs e)
        {
            fireConditionChanged();
        }

        private void OnRegExConditionChanged(object sender, EventArgs e)
        {
            fireConditionChanged();
        }

        #endregion

        #region Private Utillities

        /// <summary>
        /// A worker that is still busy is not started again, so it finishes with the database it
        /// was given before. Each worker gets the current condition in its arguments, and the
        /// loaders read CurrentItem and IsEnabled from these arguments to restore the selection.
        /// </summary>
        protected virtual void TryRestartWorkers(string database)
        {
            if (!m_mainTypeLoader.IsBusy)
            {
                m_mainTypeLoader.RunWorkerAsync(new FilterConditionLoadArgs(database, m_mainTypeCondition));
            }

            if (!m_insulatingWidthLoader.IsBusy)
            {
                m_insulatingWidthLoader.RunWorkerAsync(new FilterConditionLoadArgs(database, m_insulatingWidthCondition));
            }

            if (!m_loadRangeLoader.IsBusy)
            {
                m_loadRangeLoader.RunWorkerAsync(new FilterConditionLoadArgs(database, m_loadRangeCondition));
            }

            if (!m_heightLoader.IsBusy)
            {
                // The height and length loaders also get LinearUnit, which becomes the Unit of the
                // condition they build.
                m_heightLoader.RunWorkerAsync(
                    new LinearFilterConditionLoadArgs(database, m_heightCondition, LinearUnit));
            }

            if (!m_lengthLoader.IsBusy)
            {
                m_lengthLoader.RunWorkerAsync(
                    new LinearFilterConditionLoadArgs(database, m_lengthCondition, LinearUnit));
            }
        }

        /// <summary>
        /// Enabling cancellation lets CancelAsync set CancellationPending, which the loading
        /// handlers poll. RunWorkerCompleted is raised on the thread that called RunWorkerAsync
        /// when that thread has a synchronization context, so the property setters run there.
        /// </summary>
        protected BackgroundWorker createBackgroundWorker(
            DoWorkEventHandler dwHandler,
            RunWorkerCompletedEventHandler rwcHandler)
        {
            var worker = new BackgroundWorker
            {
                WorkerSupportsCancellation = true,
                WorkerReportsProgress = true
            };

            worker.DoWork += dwHandler;
            worker.RunWorkerCompleted += rwcHandler;

            return worker;
        }

        #region Load Main Type Implementation

        /// <summary>
        /// Runs on a background thread and builds a new FilterCondition without touching this
        /// filter's properties. The Loaded handler assigns it afterwards.
        /// </summary>
        private void OnMainTypeLoading(object sender, DoWorkEventArgs e)
        {
            var worker = (BackgroundWorker)sender;
            var args = (FilterConditionLoadArgs)e.Argument;

            DataTable mainTypeTable = null;
            // The reader is opened for this load only and disposed before the rows are processed.
            using (var reader = createReader(args.Database))
            {
                mainTypeTable = reader.readDataTable(
                    "SELECT MainType FROM TAB_ELEMENT_MAINTYPE;", "TAB_ELEMENT_MAINTYPE");
            }

            // A null table produces no result. The Loaded handler then keeps the existing
            // condition.
            if (mainTypeTable != null)
            {

                var mainTypes = new List<string>();
                foreach (DataRow row in mainTypeTable.Rows)
                {
                    // A DBNull or non-string value makes this cast throw. The error then reaches
                    // OnMainTypeLoaded through e.Error, and the existing condition is kept.
                    mainTypes.Add((string)row["MainType"]);

                    if (worker.CancellationPending)
                    {
                        break;
                    }
                }

                // A cancelled load sets e.Cancel and leaves e.Result unset, so the completion
                // handler skips it.
                e.Cancel = worker.CancellationPending;

                if (!e.Cancel)
                {
                    var condition = new FilterCondition();
                    condition.Header = PluginResource.MainType;

                    // Sorted with CompareMainType. Types not in its list get index -1 and come
                    // first, in their original order, because OrderBy is stable.
                    mainTypes = mainTypes.OrderBy(n => n, new CompareMainType()).ToList();
                    condition.View = CollectionViewSource.GetDefaultView(mainTypes);
                    // The old selection and its enabled state carry over only if the new list
                    // still contains it. Otherwise IsEnabled keeps the new condition's default.
                    if (condition.View.Contains(args.CurrentItem))
                    {
                        condition.View.MoveCurrentTo(args.CurrentItem);
                        condition.IsEnabled = args.IsEnabled;
                    }

                    e.Result = condition;
                }
            }
        }

        private void OnMainTypeLoaded(object sender, RunWorkerCompletedEventArgs e)
        {
            // Cancelled is tested before Result is read, because reading Result after a
            // cancellation throws. An error, a cancellation or a null table keeps the current
            // condition.
            if (e.Error == null && !e.Cancelled && e.Result != null)
            {
                MainTypeCondition = (FilterCondition)e.Result;
            }
        }

        #endregion

        #region Load Insulating Width Implementation

        private void OnInsulatingWidthLoading(object sender, DoWorkEventArgs e)
        {
            var worker = (BackgroundWorker)sender;
            var args = (FilterConditionLoadArgs)e.Argument;

            DataTable insulatingWidthTable = null;
            using (var reader = createReader(args.Database))
            {
                insulatingWidthTable = reader.readDataTable(
                    "SELECT Width FROM TAB_INSULATING_WIDTH;", "TAB_INSULATING_WIDTH");
            }

            if (insulatingWidthTable != null)
            {
                var insulatingWidths = new List<EInsulatingWidth>();
                foreach (DataRow row in insulatingWidthTable.Rows)
                {
                    // The column is unboxed as double, so a value of any other stored type throws.
                    // The value is then truncated to int before the enum cast, so 2.9 becomes 2.
                    insulatingWidths.Add((EInsulatingWidth)(int)(double)row["Width"]);

                    if (worker.CancellationPending)
                    {
                        break;
                    }
                }

                e.Cancel = worker.CancellationPending;

                if (!e.Cancel)
                {
                    var condition = new FilterCondition();
                    condition.Header = PluginResource.InsulatingWidth;
                    // The widths keep the table's row order, because no sort is applied.
                    condition.View = CollectionViewSource.GetDefaultView(insulatingWidths);
                    if (condition.View.Contains(args.CurrentItem))
                    {
                        condition.View.MoveCurrentTo(args.CurrentItem);
                        condition.IsEnabled = args.IsEnabled;
                    }

                    e.Result = condition;
                }
            }
        }

        /// <summary>
        /// Same guard as the main-type handler: only a successful, non-null result replaces the
        /// condition.
        /// </summary>
        private void OnInsulatingWidthLoaded(object sender, RunWorkerCompletedEventArgs e)
        {
            if (e.Error == null && !e.Cancelled && e.Result != null)
            {
                InsulatingWidthCondition = (FilterCondition)e.Result;
            }
        }

        #endregion

        #region Load Load Range Implementation

        private void OnLoadRangeLoading(object sender, DoWorkEventArgs e)
        {
            var worker = (BackgroundWorker)sender;
            var args = (FilterConditionLoadArgs)e.Argument;

            // Distinct removes duplicate load ranges before sorting, so each range appears once.
            var loadRanges = (from p in (new PocoContext(new MdbHit2DatasetProvider(args.Database).Connection)).GetRepository<Hit2Properties>()
                              select p.AsPocoPredicateBuilder().GetShortLoadRange1m())
                             .Distinct()
                             .OrderBy(loadRange => loadRange)
                             .ToList();

            // Cancellation is checked only after the whole query has run, because the query cannot
            // be interrupted.
            e.Cancel = worker.CancellationPending;

            if (!e.Cancel)
            {
                var condition = new FilterCondition();
                condition.Header = PluginResource.LoadRange;
                condition.View = CollectionViewSource.GetDefaultView(loadRanges);

                if (condition.View.Contains(args.CurrentItem))
                {
                    condition.View.MoveCurrentTo(args.CurrentItem);
                    condition.IsEnabled = args.IsEnabled;
                }

                e.Result = condition;
            }
        }

        private void OnLoadRangeLoaded(object sender, RunWorkerCompletedEventArgs e)
        {
            // No null check on Result here: when the load is not cancelled, the loader always sets
            // a condition.
            if (e.Error == null && !e.Cancelled)
            {
                LoadRangeCondition = (FilterCondition)e.Result;
            }
        }

        #endregion

        #region Load Height Implementation

        private void OnHeightLoading(object sender, DoWorkEventArgs e)
        {
            var worker = (BackgroundWorker)sender;
            var args = (LinearFilterConditionLoadArgs)e.Argument;

            var items = new List<Linear>();
            // Builds the fixed choices from 16 cm to 35 cm inclusive, 20 values in all. The
            // database is not read.
            for (int i = 16; i <= 35; i++)
            {
                items.Add(MeasurementBase<Linear, MeasurementUnit<Linear>>.Create(i, Linear.cm));

                if (worker.CancellationPending)
                {
                    break;
                }
            }

            e.Cancel = worker.CancellationPending;

            if (!e.Cancel)
            {
                var condition = new LinearFilterCondition();
                condition.Header = PluginResource.Height;
                condition.Unit = args.Unit;
                condition.Items = items;
                // Restores the previous selection only when an equal measurement is in the new
                // list.
                if (items.Contains(args.CurrentItem))
                {
                    condition.SelectedItem = args.CurrentItem;
                    condition.IsEnabled = args.IsEnabled;
                }

                e.Result = condition;
                // Cancellation is checked again after the result is set, so a cancel that comes
                // late still discards the new condition.
                e.Cancel = worker.CancellationPending;

            }
        }

        /// <summary>
        /// An error or a cancellation leaves the current height condition in place.
        /// </summary>
        private void OnHeightLoaded(object sender, RunWorkerCompletedEventArgs e)
        {
            if (e.Error == null && !e.Cancelled)
            {
                HeightCondition = (LinearFilterCondition)e.Result;
            }
        }

        #endregion

        #region Load Length Implementation

        /// <summary>
        /// Builds a fixed list of lengths in millimetres. There is no loop, so cancellation is seen
        /// only at the end.
        /// </summary>
        private void OnLengthLoading(object sender, DoWorkEventArgs e)
        {
            var worker = (BackgroundWorker)sender;
            var args = (LinearFilterConditionLoadArgs)e.Argument;

            var condition = new LinearFilterCondition();
            // The choices are 1000, 500, 333 and 250 mm, in that order.
            var items = new double[] { 1000, 500, 333, 250 }.Convert(l => MeasurementBase<Linear, MeasurementUnit<Linear>>.Create(l, Linear.mm));

            condition.Header = PluginResource.Length;
            condition.Unit = args.Unit;
            condition.Items = items;
            if (items.Contains(args.CurrentItem))
            {
                condition.SelectedItem = args.CurrentItem;
                condition.IsEnabled = args.IsEnabled;
            }

            e.Result = condition;
            // Set after e.Result, so a pending cancel makes the completion handler ignore the
            // condition already built.
            e.Cancel = worker.CancellationPending;
        }

        /// <summary>
        /// Mirrors OnHeightLoaded: the new length condition is applied only when the load neither
        /// failed nor was cancelled.
        /// </summary>
        private void OnLengthLoaded(object sender, RunWorkerCompletedEventArgs e)
        {
            if (e.Error == null && !e.Cancelled)
            {
                LengthCondition = (LinearFilterCondition)e.Result;
            }
        }

        #endregion

        /// <summary>
        /// Each call opens a separate reader on the Access MDB file, with fixed credentials and the
        /// secured level. Callers dispose it.
        /// </summary>
        private DataBaseReader createReader(string fileName)
        {
            return new DataBaseReader(
                fileName,
                DataBaseTypes.ACCESS_MDB,
                DataBaseSecurityLevel.SECURED,
                new UserInfo("Admin", "DATABASE_PASSWORD_PLACEHOLDER"));
        }

        /// <summary>
        /// Used as the main-type view's Filter, so it decides which types can be selected, not
        /// which elements match.
        /// </summary>
        private bool MainTypeConditionFilter(Object mainType)
        {
            // Compared in lower case, so "MVX" and "mvx" are treated the same way.
            switch (mainType.ToString().ToLower())
            {
                case "mvx":
                case "zvx":
                case "zdx":
                    {
                        // These X types are listed only when X elements are enabled.
                        return IsXEnabled;
                    }

                case "mv":
                case "md":
                case "zv":
                case "zd":
                    {
                        // Their non-X counterparts are hidden while X elements are enabled.
                        return !IsXEnabled;
                    }

                default:
                    {
                        // Any other type, such as dd, is always listed.
                        return true;
                    }
            }
        }

        #endregion

        /// <summary>
        /// Orders main types by their position in a fixed list rather than alphabetically.
        /// </summary>
        private class CompareMainType : IComparer<string>
        {
            /// <summary>
            /// Sort order is MV, MD, ZV, ZD, DD. The lookup is case-sensitive, so "mv" is not
            /// found.
            /// </summary>
            private List<string> mtypes = new List<string> { "MV", "MD", "ZV", "ZD", "DD" };
            #region IComparer<string> Members

            /// <summary>
            /// Example: Compare("ZV", "MD") compares 2 with 1 and returns a positive value, so ZV
            /// sorts after MD. An unlisted type gets -1 and sorts before every listed one.
            /// </summary>
            public int Compare(string s1, string s2)
            {
                return mtypes.IndexOf(s1).CompareTo(mtypes.IndexOf(s2));
            }
            #endregion
        }
    }
}
