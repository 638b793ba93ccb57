/*
 * Exports the selected element wrappers to DXF files in a folder the user picks. ExportCommand
 * shows a folder dialog and starts a BackgroundWorker. OnExporting looks up each element's graphic
 * in GraphicDataBase, writes it through a graphic from DxfFactory, and collects the file paths;
 * OnExported copies them into Results. Weak collection-change listeners on Results and
 * SelectedItems keep Header and the command's enabled state current. ToggleExpandCommand switches
 * MainRowTwo of the attached Hit2ElementViewControl between a collapsed and an expanded height,
 * and it remembers the expanded height the user resizes it to.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using FentaVan.WPF.Controls;
using HIT.Contract;
using HIT.Data;
using HIT.Data.Graphic;
using HIT.PlugIn;
using HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Graphic;
using Control=System.Windows.Forms.Control;
using MessageBox=System.Windows.Forms.MessageBox;
using FolderBrowserDialog=System.Windows.Forms.FolderBrowserDialog;
using System.Windows.Controls;
using System.Windows.Forms;
using FentaVan.Extensions;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Views
{
    /// <summary>
    /// Implements IWeakEventListener so the collections it listens to hold no strong reference to
    /// it through their handlers.
    /// </summary>
    internal class DxfViewModel : AbstractViewModel, IWeakEventListener
    {
        private static readonly PropertyChangedEventArgs
            m_isResultsExpandedArgs =
                LambdaHelper.CreatePropertyChangedArgs<DxfViewModel>(o => o.IsResultsExpanded);

        private static readonly PropertyChangedEventArgs m_headerArgs =
            LambdaHelper.CreatePropertyChangedArgs<DxfViewModel>(o => o.Header);

        private static readonly PropertyChangedEventArgs
            m_toggleExpandHeaderArgs =
                LambdaHelper.CreatePropertyChangedArgs<DxfViewModel>(o => o.ToggleExpandHeader);

        private static readonly PropertyChangedEventArgs m_selectedItemsArgs =
            LambdaHelper.CreatePropertyChangedArgs<DxfViewModel>(o => o.SelectedItems);

        private bool m_isResultsExpanded = true;

        private string m_header;

        private string m_toggleExpandHeader;

        private ObservableCollection<IHitElementWrapper> m_selectedItems;

        private readonly ObservableCollection<string> m_results = new ObservableCollection<string>();
        private readonly DelegateCommand m_exportCommand;
        private readonly DelegateCommand m_toggleExpandCommand;
        private readonly BackgroundWorker m_backgroundWorker;
        private Hit2ElementViewControl m_Hit2ElementViewControl;
        /// <summary>
        /// A negative value means the collapsed height has not been captured yet, and the first
        /// attached control supplies it. maxDXFHeight starts at 150 pixels and is replaced by the
        /// user's height while expanded.
        /// </summary>
        private GridLength minDXFHeight = new GridLength(-1, GridUnitType.Pixel);
        private GridLength maxDXFHeight = new GridLength(150, GridUnitType.Pixel);

        public DxfViewModel()
        {
            m_exportCommand = new DelegateCommand(Export, CanExport);
            m_toggleExpandCommand = new DelegateCommand(ToggleExpand);

            // m_isResultsExpanded starts true, so this first toggle leaves the view collapsed with
            // header ">>". No control is attached yet, so no row height changes.
            ToggleExpand(null);

            // Every change to Results reaches ReceiveWeakEvent and refreshes Header.
            CollectionChangedEventManager.AddListener(m_results, this);
            m_backgroundWorker = new BackgroundWorker();
            m_backgroundWorker.WorkerSupportsCancellation = true;
            m_backgroundWorker.WorkerReportsProgress = true;
            m_backgroundWorker.RunWorkerCompleted += OnExported;
            m_backgroundWorker.DoWork += OnExporting;
            m_backgroundWorker.ProgressChanged += OnProgressChanged;
        }

        public bool IsResultsExpanded
        {
            get
            {
                return m_isResultsExpanded;
            }
            set
            {
                if (!Equals(m_isResultsExpanded, value))
                {
                    m_isResultsExpanded = value;
                    firePropertyChangedEvent(m_isResultsExpandedArgs);
                }
            }
        }

        public string Header
        {
            get
            {
                return m_header;
            }
            set
            {
                if (!string.Equals(m_header, value))
                {
                    m_header = value;
                    firePropertyChangedEvent(m_headerArgs);
                }
            }
        }

        public string ToggleExpandHeader
        {
            get
            {
                return m_toggleExpandHeader;
            }
            set
            {
                if (!string.Equals(m_toggleExpandHeader, value))
                {
                    m_toggleExpandHeader = value;
                    firePropertyChangedEvent(m_toggleExpandHeaderArgs);
                }
            }
        }

        public ObservableCollection<string> Results
        {
            get
            {
                return m_results;
            }
        }

        public ICommand ToggleExpandCommand
        {
            get
            {
                return m_toggleExpandCommand;
            }
        }

        public ICommand ExportCommand
        {
            get
            {
                return m_exportCommand;
            }
        }

        public ObservableCollection<IHitElementWrapper> SelectedItems
        {
            get
            {
                return m_selectedItems;
            }
            set
            {
                if (!ReferenceEquals(m_selectedItems, value))
                {
                    if (m_selectedItems != null)
                    {
                        CollectionChangedEventManager.RemoveListener(m_selectedItems, this);
                    }

                    m_selectedItems = value;

                    if (m_selectedItems != null)
                    {
                        CollectionChangedEventManager.AddListener(m_selectedItems, this);
                    }

                    firePropertyChangedEvent(m_selectedItemsArgs);
                    // A different collection, or null, changes whether export is possible, so the
                    // command is re-queried.
                    InvalidateCanExport();
                }
            }
        }

        public IHitGraphicDataBase GraphicDataBase { get; set; }

        public IGraphicService GraphicService { get; set; }

        public Hit2ElementViewControl Hit2ElementViewControl
        {
            get
            {
                return m_Hit2ElementViewControl;
            }
            set
            {
                if (!ReferenceEquals(m_Hit2ElementViewControl, value))
                {
                    // Watches Height on the grid's second row definition so HeightChanged can
                    // record resizes; the handler moves from the old control to the new one.
                    var descriptor = System.ComponentModel.DependencyPropertyDescriptor.FromProperty(
                           System.Windows.Controls.RowDefinition.HeightProperty,
                           typeof (System.Windows.Controls.RowDefinition));
                    if (m_Hit2ElementViewControl != null)
                    {       
                        descriptor.RemoveValueChanged(m_Hit2ElementViewControl.MainGrid.RowDefinitions[1], HeightChanged);
                    }
                    m_Hit2ElementViewControl = value;
                    // The first control assigned sets the collapsed height from its MainRowTwo
                    // ActualHeight and keeps its current size. Controls assigned later are sized
                    // to the stored expanded or collapsed height for the current state.
                    if (minDXFHeight.Value < 0)
                    {
                        minDXFHeight = new GridLength(m_Hit2ElementViewControl.MainRowTwo.ActualHeight);
                    }
                    else
                    {
                        if (IsResultsExpanded) { 
                            m_Hit2ElementViewControl.MainRowTwo.Height = maxDXFHeight;}
                        else { m_Hit2ElementViewControl.MainRowTwo.Height = minDXFHeight; }
                    }

                      descriptor.AddValueChanged(m_Hit2ElementViewControl.MainGrid.RowDefinitions[1], HeightChanged);
                }
            }
        }

        /// <summary>
        /// Returns true only for collection changes from Results, which refresh the header, or from
        /// the current SelectedItems, which re-query export. Anything else is reported as
        /// unhandled.
        /// </summary>
        bool IWeakEventListener.ReceiveWeakEvent(Type managerType, object sender, EventArgs e)
        {
            if (typeof(CollectionChangedEventManager).IsAssignableFrom(managerType))
            {
                if (ReferenceEquals(sender, m_results))
                {
                    RefreshHeader();
                    return true;
                }

                if (ReferenceEquals(sender, m_selectedItems))
                {
                    InvalidateCanExport();
                    return true;
                }
            }

            return false;
        }

        private void RefreshHeader()
        {
            // With 3 results, the header is "3 " followed by the resource text; an empty list sets
            // it to null.
            if (m_results.Count > 0)
            {
                Header = string.Format("{0} {1}", m_results.Count, PluginResource.Files);
            }
            else
            {
                Header = null;
            }
        }

        private void InvalidateCanExport()
        {
            // Makes WPF re-query every command's CanExecute, including CanExport, through
            // CommandManager.
            CommandManager.InvalidateRequerySuggested();
        }

        private bool CanExport(object parameter)
        {
            // Export needs a non-empty selection and a graphic service, and it stays blocked while
            // a previous export is running.
            return SelectedItems != null && SelectedItems.Count > 0 && GraphicService != null && !m_backgroundWorker.IsBusy;
        }

        private void Export(object parameter)
        {
            // Results are cleared before the dialog opens, so cancelling the dialog still empties
            // the list and the header.
            Results.Clear();
            var exportParameter = new ExportParameter();
            using (var dialog = new FolderBrowserDialog())
            {
                if (dialog.ShowDialog() == DialogResult.OK)
                {
                    exportParameter.Folder = dialog.SelectedPath;
                    exportParameter.Factory = new DxfFactory(GraphicService, GraphicDataBase);
                    // ToList copies the selection, so the worker thread walks its own list rather
                    // than the live collection.
                    exportParameter.Elements = SelectedItems.ToList();

                    m_backgroundWorker.RunWorkerAsync(exportParameter);
                }
            }
            // Re-queries after the worker starts, so IsBusy keeps the command disabled until the
            // export completes.
            InvalidateCanExport();
        }

        private void OnProgressChanged(object sender, System.ComponentModel.ProgressChangedEventArgs e)
        {
        }

        /// <summary>
        /// Runs on the BackgroundWorker's thread, using only the parameter object plus
        /// GraphicDataBase.
        /// </summary>
        private void OnExporting(object sender, DoWorkEventArgs args)
        {
            var worker = (BackgroundWorker)sender;
            var parameter = (ExportParameter)args.Argument;
            worker.ReportProgress(0);
            var result = new ExportResult();
            result.Files = new Collection<string>();
            parameter.Elements.ForEach(element =>
            {
                IGraphicElement contract = null;
                // A wrapper without a contract is looked up by name; any other wrapper is looked
                // up by its contract.
                if (element.Contract == null)
                {
                    contract = GraphicDataBase.GetGraphicElement(element.Name);
                }
                else
                {
                    contract = GraphicDataBase.GetGraphicElement(element.Contract);
                }
             
                var detailGraphic = parameter.Factory.CreateNewGraphic();

                // An element whose graphic or base info is missing is skipped: it writes no file
                // and does not advance progress.
                if (contract != null && contract.BaseInfo != null)
                {
                    detailGraphic.GraphicElement = contract;
                    // The file is named from the element type with "/" replaced by "_", so type
                    // "A/B" gives "A_B.dxf". Two elements of the same type write to the same path,
                    // and that path is listed twice.
                    var path = Path.Combine(parameter.Folder,contract.BaseInfo.Type.Replace("/", "_") + ".dxf");
                     detailGraphic.Picture.DXF(path);

                    result.Files.Add(path);
                    // Reports the percentage of elements done. With 4 elements, the first file
                    // written reports (int)(25.0 * 1) = 25 and the fourth reports 100.
                    worker.ReportProgress((int)(100.0 / parameter.Elements.Count * result.Files.Count));
                }
            });
            // Cancellation is read only once, after every element has been processed; a cancelled
            // run sets no Result.
            args.Cancel = worker.CancellationPending;
            if (!args.Cancel)
            {
                args.Result = result;
            }
            worker.ReportProgress(100);
        }

        /// <summary>
        /// Adds the files to Results one at a time, and each Add refreshes Header through the weak
        /// listener.
        /// </summary>
        private void OnExported(object sender, RunWorkerCompletedEventArgs e)
        {
            if (e.Error == null && !e.Cancelled)
            {
                var result = (ExportResult)e.Result;
                foreach (var item in result.Files)
                {
                    Results.Add(item);

                }
            }
            else if (e.Error != null)
            {
                // A worker error appears in a message box; a cancelled run adds nothing and shows
                // nothing.
                MessageBox.Show(e.Error.Message);
            }

            InvalidateCanExport();
        }
        /// <summary>
        /// Sets the row for the state being entered before flipping the flag: collapsing applies
        /// minDXFHeight and expanding applies maxDXFHeight.
        /// </summary>
        private void ToggleExpand(object parameter)
        {
            if (m_Hit2ElementViewControl != null)
            {
                if (!IsResultsExpanded) { m_Hit2ElementViewControl.MainRowTwo.Height = maxDXFHeight; }
                else { m_Hit2ElementViewControl.MainRowTwo.Height = minDXFHeight; }
            }
            IsResultsExpanded = !IsResultsExpanded;
            // "<<" while expanded, ">>" while collapsed.
            ToggleExpandHeader = IsResultsExpanded ? "<<" : ">>";
        }

        /// <summary>
        /// Only heights seen while expanded are kept, so expanding again restores the height the
        /// user last chose.
        /// </summary>
        private void HeightChanged(object sender, EventArgs e)
        {
            if (IsResultsExpanded)
            {
                maxDXFHeight = new GridLength(m_Hit2ElementViewControl.MainRowTwo.ActualHeight, GridUnitType.Pixel) ;
            }
        }

        /// <summary>
        /// Passed from OnExporting to OnExported through the worker's Result.
        /// </summary>
        protected class ExportResult
        {
            public ICollection<string> Files { get; set; }
        }

        /// <summary>
        /// Gathered in Export before the worker starts, so OnExporting reads the selection from
        /// here rather than from SelectedItems.
        /// </summary>
        protected class ExportParameter
        {
            public string Folder { get; set; }
            public DxfFactory Factory { get; set; }
            public List<IHitElementWrapper> Elements { get; set; }
        }
    }
}
