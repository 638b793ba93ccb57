/*
 * Loads HIT elements from a database on a background worker and exposes them as a multi-selectable
 * list alongside a DXF view model. The shared view helper's selection flows one way into the DXF
 * view model, and the hosting control is passed through to it as well. Each run takes the database
 * path and the last design code set. The loader expands certain main types into three lengths and
 * builds a single element for every other type from a height lowered by 30. Under the US HIT2
 * design code it skips some records whose QsD is below 10.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using JetOleDb;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;

using FentaVan.WPF.Controls.MultiSelect;

using SellaVia.Measurement;


using HIT.Data.Elements.Poco;
using HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Elements;
using HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Filters;
using HIT.PlugIn;
using HIT.PlugIn.ViewModel;

using Hardcodet.Util.Dependencies;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Views
{
    internal class Hit2ElementViewModel : AbstractBackgroundElementLoader, IDxfProviderViewModel
    {
        protected const string ViewHelperSelectedItemsToDxfSelectedItemsBindingKey = "ViewHelper.SelectedItems->Dxf.SelectedItems";

        /// <summary>
        /// Placeholder returned by ComponentThicknessInput while the input is collapsed; a derived
        /// view model overrides both members to show a real input.
        /// </summary>
        private readonly MeasurementTextViewModel m_DummyComponentThicknessInput = new MeasurementTextViewModel();
        private string m_designCode;
        public Hit2ElementViewModel()
        {
            this.ReRunOnDatabaseChange = true;
            this.Header = PluginResource.TabHeaderHIT;
            this.Filter = new Hit2Filter();

            this.Dxf = new DxfViewModel();

            // Mirrors the view helper's selected items into Dxf so the DXF view follows the list
            // selection.
            this.m_bindings.Add(ViewHelperSelectedItemsToDxfSelectedItemsBindingKey, LambdaBinding.BindOneWay(() => ViewHelper.SelectedItems, () => Dxf.SelectedItems));
        }

        public DxfViewModel Dxf { get; }

        public virtual System.Windows.Visibility ComponentThicknessInput_Visibility
        {
            get
            {
                return System.Windows.Visibility.Collapsed;
            }
        }

        public virtual MeasurementTextViewModel ComponentThicknessInput
        {
            get
            {
                return m_DummyComponentThicknessInput;
            }
        }

        /// <summary>
        /// Kept on the Dxf view model rather than here; the control sets it from its Loaded
        /// handler.
        /// </summary>
        public Hit2ElementViewControl Hit2ElementViewControl
        {
            get
            {
                return this.Dxf.Hit2ElementViewControl;
            }
            set
            {
                this.Dxf.Hit2ElementViewControl = value;
            }
        }

        /// <summary>
        /// Write-only override that just records the code; it is read when building the run
        /// argument and again inside the loader.
        /// </summary>
        public override string DesignCode
        {
            set
            {
                if (!string.Equals(this.m_designCode, value))
                {
                    this.m_designCode = value;
                }
            }
        }

        /// <summary>
        /// Builds the source with Hit2CollectionView as its view type, set between BeginInit and
        /// EndInit because CollectionViewSource accepts a change of view type only during
        /// initialization.
        /// </summary>
        protected override System.Windows.Data.CollectionViewSource createElements()
        {
            var source = new CollectionViewSource();
            ((ISupportInitialize)source).BeginInit();
            source.CollectionViewType = typeof(Hit2CollectionView);
            ((ISupportInitialize)source).EndInit();
            return source;
        }

        /// <summary>
        /// Wraps the database path from the base, which is a string here, together with the current
        /// design code.
        /// </summary>
        protected override object GetRunArgument()
        {
            return new Hit2BackgroundWorkerParameter
            {
                DataBase = (string)base.GetRunArgument(),
                DesignCode = this.m_designCode
            };
        }

        /// <summary>
        /// Background work: it logs the design code and database path to the console, waits
        /// synchronously for the query, and turns the records into elements.
        /// </summary>
        protected override void OnElementsLoading(System.Object sender, DoWorkEventArgs e)
        {
            var worker = (BackgroundWorker)sender;
            var p = (Hit2BackgroundWorkerParameter)e.Argument;
            var percentNotifier = new AutoNotifyPercent(worker);
            percentNotifier.ProgressPercent = 0;

            //Querying dataBase
            System.Console.WriteLine("Norm:\t" + p.DesignCode);
            System.Console.WriteLine("Database:\t" + p.DataBase);

            var queryDataBaseTask = PocoPredicateProvider.QueryDataBaseAsync(Path.GetFullPath(p.DataBase));
            if (!queryDataBaseTask.IsCompleted)
            {
                queryDataBaseTask.Wait();
            }
            var records = queryDataBaseTask.Result;
            // Minimum QsD for records that are filtered by it: 10 under US HIT2 and 0 otherwise.
            // It reads the field, not the parameter's design code. The 0.001 margin lets a value
            // just below the limit pass, so 9.9995 is kept under US HIT2.
            double cx = 0;
            if (this.m_designCode == "US HIT2")
            {
                cx = 10;

            }

            var result = new List<Hit2Element>();
            for (int i = 0; i < records.Count; i++)
            {
                var record = records[i];
                switch (record.MainType.ToLower())
                {
                    case "mv":
                    case "mvx":
                    case "mvxl":
                    case "md":
                    case "dd":

                    case "ddl":

                    case "dvl":
                        // Among the expanded types, only dd is filtered by QsD, and a missing QsD
                        // never filters; a skipped record also skips the progress update for its
                        // index.
                        if (record.MainType.ToLower() == "dd") 
                        { 

                            if (record.QsD != null) 
                            {
                                if (record.QsD.Value < cx - 0.001)
                                {
                                    continue;
                                }
                            }
                        }
                        // Three candidates per record, with lengths 30, 35 and 50; only heights
                        // that are multiples of 10 up to 350 are kept.
                        var elements = new List<Hit2Element>
                        {
                            new Hit2Element(record, 30, p.DesignCode),
                            new Hit2Element(record, 35, p.DesignCode),
                            new Hit2Element(record, 50, p.DesignCode)
                        };
                        elements.ForEach(element => element.Contract = new HIT.Data.Hit2Element
                        {
                            MainType = element.MainType,
                            Length = element.Length,
                            Type = element.Name,
                            h = element.Height
                        });
                        result.AddRange(elements.Where(item => item.Height % 10d == 0d && item.Height <= 350d));
                        break;
                    // Any other main type yields one element of length 30, built while the
                    // record's Height is lowered by 30 (for example, 200 becomes 170); the height
                    // is restored afterwards, so the record keeps its value. The same QsD check
                    // applies here.
                    default:
                        if (record.QsD != null)
                        {
                            if (record.QsD.Value < cx - 0.001)
                            {
                                continue;
                            }
                        }
                        record.Height -= 30;
                        result.Add(new Hit2Element(record, 30, p.DesignCode));
                        record.Height += 30;
                        break;
                }

                var progressPercent = 100.0 / records.Count * i;
                percentNotifier.ProgressPercent = (int)progressPercent;
            }

            // Cancellation is checked only once the loop ends; the ordered result is set only when
            // the work was not cancelled.
            e.Cancel = worker.CancellationPending;
            if (!e.Cancel)
            {
                e.Result = OrderHelper.Order(result);
            }

            //***QueryDataBase completeted
            percentNotifier.ProgressPercent = 100;
        }
    }
}
