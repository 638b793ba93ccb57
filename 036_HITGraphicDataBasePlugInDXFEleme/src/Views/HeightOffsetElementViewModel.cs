/*
 * Offers a height-offset variant of the HIT element list whose loading depends on a component
 * thickness entered by the user. The thickness input is bound two ways to a private thickness
 * value, and any entry under 175 mm is raised to 175 mm. Each accepted change restarts the
 * background load with a parameter that carries the database path and that thickness. The loader
 * turns each matching database record into up to six elements, pairing three lengths with the
 * codes OD and OU. It then hands them, ordered, to the base list.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using JetOleDb;
using System.IO;
using System.Linq;

using SellaVia.Measurement;

using HIT.Data.Elements.Poco;
using HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Elements;
using HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Filters;
using HIT.PlugIn;
using HIT.PlugIn.ViewModel;

using Hardcodet.Util.Dependencies;

using FentaVan.Extensions;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Views
{
    internal class HeightOffsetElementViewModel : Hit2ElementViewModel
    {
        /// <summary>
        /// Keys under which the constructor stores its bindings in m_bindings; each key names the
        /// source and target of one binding.
        /// </summary>
        protected const string ComponentThicknessInputValueToComponentThicknessBindingKey = "ComponentThicknessInput.Value<->ComponentThickness";
        protected const string ComponentThicknessInputValueToComponentThicknessInputValueValidationBindingKey = "ComponentThicknessInput.Value<->ComponentThicknessInput.Value";
        protected const string LinearUnitToComponentThicknessInputUnitBindingKey = "LinearUnit->ComponentThicknessInput.Unit";

        private static readonly PropertyChangedEventArgs m_componentThicknessArgs = EventExtensions.CreatePropertyChangedArgs((HeightOffsetElementViewModel o) => o.ComponentThickness);
        private SellaVia.Measurement.IMeasureable m_componentThickness;
        private readonly MeasurementTextViewModel m_componentThicknessInput;

        /// <summary>
        /// Compares thicknesses by their value in millimetres, so the setter ignores a new value
        /// that equals the current one after conversion, even if it is given in another unit.
        /// </summary>
        private readonly ComponentThicknessComparer m_componentThicknessComparer = new ComponentThicknessComparer();

        public HeightOffsetElementViewModel()
        {
            this.ReRunOnDatabaseChange = true;
            this.Header = PluginResource.TabHeaderHeightOffset;
            this.Filter = new HeightOffsetFilter
            {
                LinearUnit = this.LinearUnit
            };

            this.m_componentThicknessInput = new MeasurementTextViewModel
            {
                Header = PluginResource.ComponentThickness,
                Unit = this.LinearUnit
            };

            // Binds the input's Value back onto itself so a typed thickness under 175 mm is
            // replaced at once; for example, 120 mm becomes 175 mm, while 200 mm stays as entered.
            this.m_bindings.Add(ComponentThicknessInputValueToComponentThicknessInputValueValidationBindingKey, Hardcodet.Util.Dependencies.LambdaBinding.BindOneWay(() => this.m_componentThicknessInput.Value, () => this.m_componentThicknessInput.Value, componentThickness => componentThickness.get_Value("mm") < 175.0 ? MeasurementBase<Linear, MeasurementUnit<Linear>>.Create(175.0, Linear.mm) : componentThickness));
            // Pushes the input value, clamped the same way, into ComponentThickness, and copies
            // ComponentThickness back to the input unchanged.
            this.m_bindings.Add(ComponentThicknessInputValueToComponentThicknessBindingKey, LambdaBinding.BindTwoWay(() => this.m_componentThicknessInput.Value, () => this.ComponentThickness, componentThickness => componentThickness.get_Value("mm") < 175.0 ? MeasurementBase<Linear, MeasurementUnit<Linear>>.Create(175.0, Linear.mm) : componentThickness, value => value));
            // Keeps the input's display unit following LinearUnit, whereas the filter receives
            // LinearUnit only once, at construction.
            this.m_bindings.Add(LinearUnitToComponentThicknessInputUnitBindingKey, Hardcodet.Util.Dependencies.LambdaBinding.BindOneWay(() => this.LinearUnit, () => this.ComponentThicknessInput.Unit));

            // Starts at the 175 mm minimum; this goes through the setter, so it may already start
            // a load if the base reports a database path.
            ComponentThickness = MeasurementBase<Linear, MeasurementUnit<Linear>>.Create(175.0, Linear.mm);
        }

        private IMeasureable ComponentThickness
        {
            get
            {
                return this.m_componentThickness;
            }
            set
            {
                // Only a real change in millimetres stores the value, restarts loading and raises
                // PropertyChanged; setting an equal thickness again does nothing.
                if (!this.m_componentThicknessComparer.Equals(this.m_componentThickness, value))
                {
                    this.m_componentThickness = value;

                    // The parameter is built after the new value is stored, because GetRunArgument
                    // reads m_componentThickness; a blank database path skips the load but still
                    // raises the notification.
                    var p = (HeightOffsetBackgroundWorkerParameter)this.GetRunArgument();
                    if (!string.IsNullOrWhiteSpace(p.DataBase))
                    {
                        this.RunWorkerAsync(p);
                    }

                    this.firePropertyChangedEvent(m_componentThicknessArgs);
                }
            }
        }

        /// <summary>
        /// Overrides the base's Collapsed so this tab shows the thickness input.
        /// </summary>
        public override System.Windows.Visibility ComponentThicknessInput_Visibility
        {
            get
            {
                return System.Windows.Visibility.Visible;
            }
        }

        public override MeasurementTextViewModel ComponentThicknessInput
        {
            get
            {
                return this.m_componentThicknessInput;
            }
        }

        /// <summary>
        /// Extends the base parameter, keeping only its database path, with the current thickness;
        /// the base's design code is not carried over.
        /// </summary>
        protected override object GetRunArgument()
        {
            return new HeightOffsetBackgroundWorkerParameter
            {
                DataBase = ((Hit2BackgroundWorkerParameter)base.GetRunArgument()).DataBase,
                ComponentThickness = this.m_componentThickness
            };
        }

        /// <summary>
        /// Runs on the background worker: it waits synchronously for the database query, then
        /// builds elements only for records whose main type is mv, mvx or md in any letter case,
        /// and drops every other type.
        /// </summary>
        protected override void OnElementsLoading(System.Object sender, DoWorkEventArgs e)
        {
            var worker = (BackgroundWorker)sender;
            var p = (HeightOffsetBackgroundWorkerParameter)e.Argument;
            var percentNotifier = new AutoNotifyPercent(worker);
            percentNotifier.ProgressPercent = 0;

            //Querying dataBase
            var queryDataBaseTask = PocoPredicateProvider.QueryDataBaseAsync(Path.GetFullPath(p.DataBase));
            if (!queryDataBaseTask.IsCompleted)
            {
                queryDataBaseTask.Wait();
            }
            var records = queryDataBaseTask.Result;

            var result = new List<Hit2Element>();
            for (int i = 0; i < records.Count; i++)
            {
                var record = records[i];
                switch (record.MainType.ToLower())
                {
                    case "mv":
                    case "mvx":
                    case "md":
                        // Six candidates per record: lengths 30, 35 and 50, each with OD and OU,
                        // all given the thickness in millimetres truncated to an int; for example,
                        // 182.6 mm is passed as 182.
                        var elements = new List<Hit2Element>
                        {
                            new Hit2Element(record, 30, "OD", (int)p.ComponentThickness.get_Value(Linear.mm.Symbol)),
                            new Hit2Element(record, 35, "OD", (int)p.ComponentThickness.get_Value(Linear.mm.Symbol)),
                            new Hit2Element(record, 50, "OD", (int)p.ComponentThickness.get_Value(Linear.mm.Symbol)),
                            new Hit2Element(record, 30, "OU", (int)p.ComponentThickness.get_Value(Linear.mm.Symbol)),
                            new Hit2Element(record, 35, "OU", (int)p.ComponentThickness.get_Value(Linear.mm.Symbol)),
                            new Hit2Element(record, 50, "OU", (int)p.ComponentThickness.get_Value(Linear.mm.Symbol))
                        };
                        // Each element receives a contract that copies its main type, length, name
                        // and height.
                        elements.ForEach(element => element.Contract = new HIT.Data.Hit2Element
                        {
                            MainType = element.MainType,
                            Length = element.Length,
                            Type = element.Name,
                            h = element.Height
                        });
                        // Keeps only heights that are multiples of 10 up to 350, so a record may
                        // contribute fewer than six elements, or none.
                        result.AddRange(elements.Where(item => item.Height % 10d == 0d && item.Height <= 350d));
                        break;
                }

                // Progress for index i out of the record count; with 4 records this reports 0, 25,
                // 50 and 75 before the final 100.
                var progressPercent = 100.0 / records.Count * i;
                percentNotifier.ProgressPercent = (int)progressPercent;
            }

            // Cancellation is checked only after the whole loop has run; when it is pending, no
            // result is set.
            e.Cancel = worker.CancellationPending;
            if (!e.Cancel)
            {
                e.Result = OrderHelper.Order(result);
            }

            //***QueryDataBase completeted
            percentNotifier.ProgressPercent = 100;
        }

        /// <summary>
        /// Equality by millimetre value, returning false when exactly one side is null; GetHashCode
        /// returns 0 for null and otherwise the object's own hash.
        /// </summary>
        protected class ComponentThicknessComparer : IEqualityComparer<SellaVia.Measurement.IMeasureable>
        {
            public bool Equals(SellaVia.Measurement.IMeasureable x, SellaVia.Measurement.IMeasureable y)
            {
                if (x == null ^ y == null)
                {
                    return false;
                }

                return x.get_Value(SellaVia.Measurement.Linear.mm.Symbol).EqualsEx(y.get_Value(SellaVia.Measurement.Linear.mm.Symbol));
            }

            public int GetHashCode(IMeasureable obj)
            {
                if (obj == null)
                {
                    return 0;
                }

                return obj.GetHashCode();
            }
        }
    }
}
