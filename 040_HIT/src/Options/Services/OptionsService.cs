/*
 * Loads the application's option groups (2D, 3D, printing) and several single options, exposes
 * them through IOptionsService, and runs the options dialog. The constructor builds the groups
 * from the "Options" configuration section. It then overlays some single options with values
 * persisted through SellaVia.Setting. ShowDialog snapshots the current values by cloning them and
 * shows the window; on OK, saveSettings writes every option back through reflection and may push
 * MaximumUtilization into the open model, while on cancel the Rollback overloads copy the snapshot
 * values back. The OK path of ShowDialog and ShowMeasurementDialog both read the provider stored
 * by OnContainerLoadFinished, so that call has to come first.
 */
using FentaVan.Extensions;
using SellaVia;
using SellaVia.Common;
using SellaVia.Services;
using HIT.Contract;
using HIT.Project;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Configuration;
using System.Drawing;
using System.Globalization;
using System.Reflection;
using System.Threading;

namespace HIT.Options.Services {
    public class OptionsService : IOptionsService, IService, IDelayLoadService {
        /// <summary>
        /// Stays null until OnContainerLoadFinished stores the container.
        /// </summary>
        private IServiceProvider m_serviceProvider;
        private Options3D m_options3D;
        private Options2D m_options2D;
        private OptionsPrinting m_optionsPrinting;
        private Option<string> m_alternativeDefaultPrinter;
        private Option<bool> m_setMeasurementsOnDesignCodeChange;
        /// <summary>
        /// These three fields are created here rather than by the factory; the constructor fills
        /// the first two from stored settings and replaces the third with a factory-built instance.
        /// </summary>
        private Option<bool> m_isSearchForProgramUpdates = new Option<bool>();
        private Option<double> m_MaximumUtilization = new Option<double>();
        private Option<bool> m_PrintexportAllowedWhenHighDPI = new Option<bool>();

        /// <summary>
        /// Every option is created or read while the invariant culture is active, so stored numbers
        /// such as "0.95" parse the same under cultures that use a decimal comma.
        /// </summary>
        public OptionsService() {
            // Aktuellen Kulturschema zwischenspeichern
            CultureInfo cultureInfo = Thread.CurrentThread.CurrentCulture;
            // Kulturschema für korrektes Parsen auf invariant ändern
            Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture;

            OptionFactory factory = new OptionFactory();
            // Holds null when the section is missing or is not this dictionary type; it is passed
            // to the factory and the group constructors as it is.
            Dictionary<string, IOptionReference> options = ConfigurationManager.GetSection("Options") as Dictionary<string, IOptionReference>;
            // These assignments go through the property setters, so each one is kept only if it is
            // non-null and of the concrete group type.
            Options3D = new Options3D(factory, options);
            Options2D = new Options2D(factory, options);
            OptionsPrinting = new OptionsPrinting(factory, options);
            AlternativeDefaultPrinter = factory.create<string>(options, "AlternativeDefaultPrinter");
            SetMeasurementsOnDesignCodeChange = factory.create<bool>(options, "SetMeasurementsOnDesignCodeChange");

            // The value built from the configuration section is used only as the fallback, so a
            // value stored under "Options"/"SetMeasurementsOnDesignCodeChange" takes precedence
            // over the configuration.
            m_setMeasurementsOnDesignCodeChange.Value = SellaVia.Setting.GetValue<bool>("Options", "SetMeasurementsOnDesignCodeChange", SetMeasurementsOnDesignCodeChange.Value);
            m_setMeasurementsOnDesignCodeChange.DefaultValue = true;

            // Suchen nach Programmaktualisierungen
            m_isSearchForProgramUpdates.Value = SellaVia.Setting.GetValue<bool>("Options", "IsSearchForProgramUpdates", true);
            m_isSearchForProgramUpdates.DefaultValue = true;

            // With no stored value, the utilization starts at 1; saveSettings writes it back under
            // the same section and key.
            m_MaximumUtilization.Value = SellaVia.Setting.GetValue<double>("Options", "MaximumUtilization", 1d);
            m_MaximumUtilization.DefaultValue = 1d;

            // The key comes from nameof, so it is the literal "PrintexportAllowedWhenHighDPI", and
            // this replaces the instance created at the field declaration.
            m_PrintexportAllowedWhenHighDPI = factory.create<bool>(options, nameof(PrintexportAllowedWhenHighDPI));

            // Kulturschema für korrektes Parsen wieder herstellen
            Thread.CurrentThread.CurrentCulture = cultureInfo;
        }

        /// <summary>
        /// Returns the runtime type name, so a subclass reports its own name.
        /// </summary>
        public string Name {
            get { return GetType().Name; }
        }

        /// <summary>
        /// Read-only; the instance built in the constructor is the one saveSettings writes and
        /// SetDefault resets.
        /// </summary>
        public IOption<bool> IsSearchForProgramUpdates {
            get {
                return m_isSearchForProgramUpdates;
            }
        }

        #region IOptionService
        /// <summary>
        /// The explicit interface members only forward to the public properties below, so callers
        /// typed as IOptionsService share the same option objects.
        /// </summary>
        IOption<string> IOptionsService.AlternativeDefaultPrinter {
            get { return AlternativeDefaultPrinter; }
        }

        IOptions2D IOptionsService.Options2D {
            get { return Options2D; }
        }

        IOptions3D IOptionsService.Options3D {
            get { return Options3D; }
        }

        IOptionsPrinting IOptionsService.OptionsPrinting {
            get { return OptionsPrinting; }
        }

        IOption<bool> IOptionsService.SetMeasurementsOnDesignCodeChange {
            get { return SetMeasurementsOnDesignCodeChange; }
        }
        #endregion IOptionService

        /// <summary>
        /// Liste der Optionen zur 3D-Ansicht.
        /// </summary>
        public IOptions3D Options3D {
            get => m_options3D;
            set {
                // The field changes only when the new value differs from the current one and is an
                // Options3D or a subclass of it. Any other IOptions3D implementation is ignored
                // without an error. ThrowIfNull runs before the comparison.
                if (m_options3D != value.ThrowIfNull(nameof(value)) && typeof(Options3D).IsAssignableFrom(value.GetType())) {
                    m_options3D = (Options3D)value;
                }
            }
        }

        /// <summary>
        /// Liste der Optionen zur 2D-Ansicht.
        /// </summary>
        public IOptions2D Options2D {
            // Same guard as Options3D: a non-null value that differs from the current one and is
            // an Options2D replaces the field; any other implementation is ignored.
            get => m_options2D;
            set {
                if (m_options2D != value.ThrowIfNull(nameof(value)) && typeof(Options2D).IsAssignableFrom(value.GetType())) {
                    m_options2D = (Options2D)value;
                }
            }
        }

        /// <summary>
        /// Liste der Optionen zum Drucken.
        /// </summary>
        public IOptionsPrinting OptionsPrinting {
            get => m_optionsPrinting;
            set {
                if (m_optionsPrinting != value.ThrowIfNull(nameof(value)) && typeof(OptionsPrinting).IsAssignableFrom(value.GetType())) {
                    m_optionsPrinting = (OptionsPrinting)value;
                }
            }
        }

        /// <summary>
        /// Alternativer Standarddrucker.
        /// </summary>
        public IOption<string> AlternativeDefaultPrinter {
            // Only an Option<string> instance is accepted; the same guard pattern applies to the
            // single-option setters below.
            get => m_alternativeDefaultPrinter;
            set {
                if (m_alternativeDefaultPrinter != value.ThrowIfNull(nameof(value)) && typeof(Option<string>).IsAssignableFrom(value.GetType())) {
                    m_alternativeDefaultPrinter = (Option<string>)value;
                }
            }
        }

        public IOption<bool> SetMeasurementsOnDesignCodeChange {
            get => m_setMeasurementsOnDesignCodeChange;
            set {
                if (m_setMeasurementsOnDesignCodeChange != value.ThrowIfNull(nameof(value)) && typeof(Option<bool>).IsAssignableFrom(value.GetType())) {
                    m_setMeasurementsOnDesignCodeChange = (Option<bool>)value;
                }
            }
        }

        /// <summary>
        /// The ShowDialog OK path compares this option's Value against its snapshot to decide
        /// whether the model must be updated.
        /// </summary>
        public IOption<double> MaximumUtilization {
            get => m_MaximumUtilization;
            set {
                if (m_MaximumUtilization != value.ThrowIfNull(nameof(value)) && typeof(Option<double>).IsAssignableFrom(value.GetType())) {
                    m_MaximumUtilization = (Option<double>)value;
                }
            }
        }

        /// <summary>
        /// Has no setter, and ShowDialog neither snapshots nor rolls it back.
        /// </summary>
        public IOption<bool> PrintexportAllowedWhenHighDPI {
            get {
                return m_PrintexportAllowedWhenHighDPI;
            }
        }

        /// <summary>
        /// Only the 2D and 3D references are cleared; saveSettings and SetDefault check each group
        /// for null before using it.
        /// </summary>
        public void Dispose() {
            m_options3D = null;
            m_options2D = null;
        }

        public void OnContainerLoadFinished(IServiceProvider container) {
            m_serviceProvider = container;
        }

        /// <summary>
        /// The clones are snapshots of the values before the dialog opens; the cancel branch copies
        /// them back into the live objects. IsSearchForProgramUpdates is not snapshotted.
        /// </summary>
        public void ShowDialog() {
            // Kopie bestehender Einstellungen
            Options2D options2D = m_options2D.Clone();
            Options3D options3D = m_options3D.Clone();
            OptionsPrinting optionsPrinting = m_optionsPrinting.Clone();
            var alternativeDefaultPrinter = m_alternativeDefaultPrinter.Clone();
            var setMeasurementsOnDesignCodeChange = m_setMeasurementsOnDesignCodeChange.Clone();
            var maximumUtilization = m_MaximumUtilization.Clone();

            OptionWindow view = new OptionWindow();
            // The view model receives this service; it is disposed once the modal window has
            // closed, whichever way the dialog ended.
            using (OptionWindowViewModel viewModel = new OptionWindowViewModel(this)) {
                view.DataContext = viewModel;
                // Window.ShowDialog returns a nullable bool; both null and false take the cancel
                // branch.
                var result = view.ShowDialog();
                // Optionen gelten aber nur bei OK Auswahl
                if (result.HasValue && result.Value == true) {
                    // Einstellungen speichern
                    saveSettings();

                    if (m_MaximumUtilization != null) {
                        // Controller holen
                        var viewController = m_serviceProvider.GetService<IViewController>();
                        if (viewController != null) {
                            // The model is updated only if the utilization moved by more than
                            // 0.0001 and the current model is a HitPosition. For example, 1.0
                            // changed to 0.95 differs by 0.05 and is pushed, while 1.0 changed to
                            // 1.00005 is not.
                            if (Math.Abs(m_MaximumUtilization.Value - maximumUtilization.Value) > 0.0001 && viewController.Model is HitPosition hitPosition) {
                                hitPosition.GeneralStatements.MaximumUtilization = m_MaximumUtilization.Value;
                            }
                        }
                    }
                } else {
                    // Änderungen rückgängig machen
                    Rollback(m_options2D, options2D);
                    // Rollback copies values into the existing group objects instead of replacing
                    // them, so m_options2D, m_options3D and m_optionsPrinting keep their identity.
                    Rollback(m_options3D, options3D);
                    Rollback(m_optionsPrinting, optionsPrinting);

                    // The single options are restored by copying only their Value from the cloned
                    // snapshot.
                    m_alternativeDefaultPrinter.Value = alternativeDefaultPrinter.Value;
                    m_setMeasurementsOnDesignCodeChange.Value = setMeasurementsOnDesignCodeChange.Value;
                    m_MaximumUtilization.Value = maximumUtilization.Value;
                }
            }
        }

        /// <summary>
        /// Opens the measurement options window modally and ignores its result; the view model is
        /// built from the stored service provider.
        /// </summary>
        public void ShowMeasurementDialog() {
            MeasurementOptionWindow view = new MeasurementOptionWindow();
            using (MeasurementOptionViewModel viewModel = new MeasurementOptionViewModel(m_serviceProvider)) {
                view.DataContext = viewModel;
                view.ShowDialog();
            }
        }

        /// <summary>
        /// Switching to the invariant culture makes ToString write numbers with a dot. For example,
        /// 0.95 is written as "0.95" and not "0,95", so the constructor can read it back.
        /// </summary>
        void saveSettings() {
            // Aktuellen Kulturschema zwischenspeichern
            CultureInfo cultureInfo = Thread.CurrentThread.CurrentCulture;
            // Kulturschema für korrektes Parsen auf invariant ändern
            Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture;

            if (m_options2D != null) {
                var properties = Options2D.GetType().GetProperties();
                // Alle Optionen durchlaufen
                foreach (var property in properties) {
                    // Only properties whose type implements IOption are written; each goes to
                    // section "Option" under "Options2D." plus the property name.
                    if (property.PropertyType.GetInterface(typeof(IOption).FullName) != null) {
                        var option = (IOption)property.GetValue(Options2D, null);

                        // Prüfung ob Option vom Color-Typ ist
                        if (option is IOption<Color> colorOption) {
                            ColorConverter colorConverter = new ColorConverter();
                            SellaVia.Setting.SetValue("Option", "Options2D." + property.Name, colorConverter.ConvertToInvariantString(colorOption.Value));
                        } else {
                            SellaVia.Setting.SetValue("Option", "Options2D." + property.Name, option.Value.ToString());
                        }
                    }
                }
            }

            // Setzen der 3D-Einstellungen
            if (m_options3D != null) {
                // In the 3D loop, every IOption property, whatever its value type, is written with
                // ToString under "Options3D." plus the property name.
                var properties = Options3D.GetType().GetProperties();
                // Alle Optionen durchlaufen
                foreach (var property in properties) {
                    if (property.PropertyType.GetInterface(typeof(IOption).FullName) != null) {
                        var option = (IOption)property.GetValue(Options3D, null);
                        SellaVia.Setting.SetValue("Option", "Options3D." + property.Name, option.Value.ToString());
                    }
                }
            }

            // Druck-Einstellung
            if (m_optionsPrinting != null) {
                var properties = OptionsPrinting.GetType().GetProperties();
                // Alle Optionen durchlaufen
                foreach (var property in properties) {
                    if (property.PropertyType.GetInterface(typeof(IOption).FullName) != null) {
                        var option = (IOption)property.GetValue(OptionsPrinting, null);
                        // Printing options use the key prefix "Printing.", not the group's type
                        // name.
                        SellaVia.Setting.SetValue("Option", "Printing." + property.Name, option.Value.ToString());
                    }
                }
            }

            // Suchen nach Programmaktualisierungen
            if (m_isSearchForProgramUpdates != null) {
                // The single options go to section "Options", which is the section the constructor
                // reads them from.
                SellaVia.Setting.SetValue("Options", "IsSearchForProgramUpdates", m_isSearchForProgramUpdates.Value.ToString());
            }

            // AlternativeDefaultPrinter
            if (m_alternativeDefaultPrinter != null) {
                SellaVia.Setting.SetValue("Options", "AlternativeDefaultPrinter", m_alternativeDefaultPrinter.Value);
            }

            // SetMeasurementsOnDesignCodeChange
            if (m_setMeasurementsOnDesignCodeChange != null) {
                SellaVia.Setting.SetValue("Options", "SetMeasurementsOnDesignCodeChange", m_setMeasurementsOnDesignCodeChange.Value.ToString());
            }

            // MaximumUtilization
            if (m_MaximumUtilization != null) {
                // "0.00##" writes two to four decimals. For example, 1 becomes "1.00", 0.95
                // becomes "0.95" and 0.123456 becomes "0.1235".
                SellaVia.Setting.SetValue("Options", "MaximumUtilization", m_MaximumUtilization.Value.ToString("0.00##"));
            }

            // A single Save call follows all the SetValue calls for the groups and single options
            // above.
            SellaVia.Setting.Save();

            // Kulturschema für korrektes Parsen wieder herstellen
            Thread.CurrentThread.CurrentCulture = cultureInfo;
        }

        /// <summary>
        /// Calls SetDefault on each group and single option that is not null;
        /// PrintexportAllowedWhenHighDPI is not reset, and nothing is saved here.
        /// </summary>
        internal void SetDefault() {
            if (OptionsPrinting != null) {
                OptionsPrinting.SetDefault();
            }
            if (Options3D != null) {
                Options3D.SetDefault();
            }
            if (Options2D != null) {
                Options2D.SetDefault();
            }
            if (AlternativeDefaultPrinter != null) {
                AlternativeDefaultPrinter.SetDefault();
            }
            if (SetMeasurementsOnDesignCodeChange != null) {
                SetMeasurementsOnDesignCodeChange.SetDefault();
            }
            if (IsSearchForProgramUpdates != null) {
                IsSearchForProgramUpdates.SetDefault();
            }
            if (MaximumUtilization != null) {
                MaximumUtilization.SetDefault();
            }
        }

        /// <summary>
        /// Copies each listed 2D color option's Value from the snapshot to the live object. A color
        /// option added to Options2D must also be listed here, or cancelling the dialog will not
        /// restore it.
        /// </summary>
        private void Rollback(Options2D target, Options2D original) {
            // 2D
            target.BackgroundColorOption.Value = original.BackgroundColorOption.Value;
            target.BD_ElementColorOption.Value = original.BD_ElementColorOption.Value;
            target.BQ_ElementColorOption.Value = original.BQ_ElementColorOption.Value;
            target.BQshort_ElementColorOption.Value = original.BQshort_ElementColorOption.Value;
            target.BQZ_ElementColorOption.Value = original.BQZ_ElementColorOption.Value;
            target.BQZshort_ElementColorOption.Value = original.BQZshort_ElementColorOption.Value;
            target.BX_ElementColorOption.Value = original.BX_ElementColorOption.Value;
            target.BXECK_ElementColorOption.Value = original.BXECK_ElementColorOption.Value;
            target.BXMOD_ElementColorOption.Value = original.BXMOD_ElementColorOption.Value;
            target.DD_ElementColorOption.Value = original.DD_ElementColorOption.Value;
            target.DEFAULT_ElementColorOption.Value = original.DEFAULT_ElementColorOption.Value;
            target.DimensionLineColorOption.Value = original.DimensionLineColorOption.Value;
            target.FK_ElementColorOption.Value = original.FK_ElementColorOption.Value;
            target.InteriorSlabColorOption.Value = original.InteriorSlabColorOption.Value;
            target.LoadColorOption.Value = original.LoadColorOption.Value;
            target.MD_ElementColorOption.Value = original.MD_ElementColorOption.Value;
            target.MV_ElementColorOption.Value = original.MV_ElementColorOption.Value;
            target.MVX_ElementColorOption.Value = original.MVX_ElementColorOption.Value;
            target.SlabColorOption.Value = original.SlabColorOption.Value;
            target.VT_ElementColorOption.Value = original.VT_ElementColorOption.Value;
            target.ZD_ElementColorOption.Value = original.ZD_ElementColorOption.Value;
            target.ZV_ElementColorOption.Value = original.ZV_ElementColorOption.Value;
            target.ZDX_ElementColorOption.Value = original.ZDX_ElementColorOption.Value;
            target.ZVX_ElementColorOption.Value = original.ZVX_ElementColorOption.Value;
            target.DDL_ElementColorOption.Value = original.DDL_ElementColorOption.Value;
            target.DVL_ElementColorOption.Value = original.DVL_ElementColorOption.Value;
            target.MVXL_ElementColorOption.Value = original.MVXL_ElementColorOption.Value;
            target.HT_ElementColorOption.Value = original.HT_ElementColorOption.Value;
            target.TA_ElementColorOption.Value = original.TA_ElementColorOption.Value;
        }

        /// <summary>
        /// This 3D list is kept separately from the 2D one and has to be updated whenever Options3D
        /// gains or loses a color option.
        /// </summary>
        private void Rollback(Options3D target, Options3D original) {
            // 3D
            target.BackgroundColorOption.Value = original.BackgroundColorOption.Value;
            target.BD_ElementColorOption.Value = original.BD_ElementColorOption.Value;
            target.BQ_ElementColorOption.Value = original.BQ_ElementColorOption.Value;
            target.BQshort_ElementColorOption.Value = original.BQshort_ElementColorOption.Value;
            target.BQZ_ElementColorOption.Value = original.BQZ_ElementColorOption.Value;
            target.BQZshort_ElementColorOption.Value = original.BQZshort_ElementColorOption.Value;
            target.BX_ElementColorOption.Value = original.BX_ElementColorOption.Value;
            target.BXECK_ElementColorOption.Value = original.BXECK_ElementColorOption.Value;
            target.BXMOD_ElementColorOption.Value = original.BXMOD_ElementColorOption.Value;
            target.DD_ElementColorOption.Value = original.DD_ElementColorOption.Value;
            target.DEFAULT_ElementColorOption.Value = original.DEFAULT_ElementColorOption.Value;
            target.FK_ElementColorOption.Value = original.FK_ElementColorOption.Value;
            target.InteriorSlabColorOption.Value = original.InteriorSlabColorOption.Value;
            target.MD_ElementColorOption.Value = original.MD_ElementColorOption.Value;
            target.MV_ElementColorOption.Value = original.MV_ElementColorOption.Value;
            target.MVX_ElementColorOption.Value = original.MVX_ElementColorOption.Value;
            target.SlabColorOption.Value = original.SlabColorOption.Value;
            target.VT_ElementColorOption.Value = original.VT_ElementColorOption.Value;
            target.ZD_ElementColorOption.Value = original.ZD_ElementColorOption.Value;
            target.ZV_ElementColorOption.Value = original.ZV_ElementColorOption.Value;
            target.ZDX_ElementColorOption.Value = original.ZDX_ElementColorOption.Value;
            target.ZVX_ElementColorOption.Value = original.ZVX_ElementColorOption.Value;
            target.DDL_ElementColorOption.Value = original.DDL_ElementColorOption.Value;
            target.DVL_ElementColorOption.Value = original.DVL_ElementColorOption.Value;
            target.MVXL_ElementColorOption.Value = original.MVXL_ElementColorOption.Value;
            target.HT_ElementColorOption.Value = original.HT_ElementColorOption.Value;
            target.TA_ElementColorOption.Value = original.TA_ElementColorOption.Value;
        }

        /// <summary>
        /// Only FontFamily and FontSize are restored from the snapshot when the dialog is
        /// cancelled.
        /// </summary>
        private void Rollback(OptionsPrinting target, OptionsPrinting original) {
            target.FontFamily.Value = original.FontFamily.Value;
            target.FontSize.Value = original.FontSize.Value;
        }
    }
}
