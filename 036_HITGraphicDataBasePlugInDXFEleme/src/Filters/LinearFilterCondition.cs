using System;
using System.ComponentModel;
using Hardcodet.Util.Dependencies;
using FentaVan.WPF.Controls.Measurement;
using SellaVia.Measurement;
using HIT.PlugIn;
using System.Windows.Controls;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Filters {
    /// <summary>
    /// Modelbinding zur Steuereinheit des Filters für die Abfrage nach einer Linearen Messgröße.
    /// </summary>
    public class LinearFilterCondition : MeasurementComboBoxViewModel<Linear>, IFilterCondition<Linear> {
        /// <summary>
        /// Property Header.
        /// </summary>
        private string m_header = string.Empty;
        /// <summary>
        /// Property HeaderUnit.
        /// </summary>
        private string m_headerUnit = string.Empty;
        /// <summary>
        /// Component Binding für HeaderUnit.
        /// </summary>
        private readonly LambdaBinding m_headerUnitBinding;

        /// <summary>
        /// Initialisiert eine neue Instanz der <see cref="LinearFilterCondition"/>-Klasse.
        /// </summary>
        public LinearFilterCondition()
        {
            // The one-way binding keeps HeaderUnit equal to Unit.Symbol for the whole lifetime of
            // the object.
            this.m_headerUnitBinding = this.createUnitToHeaderUnitBinding();
            // New conditions start disabled, so they do not restrict a filter until the user
            // enables them.
            this.IsEnabled = false;
            // Listening to its own PropertyChanged turns changes of IsEnabled or SelectedItem into
            // ConditionChanged for older subscribers.
            this.PropertyChanged += this.OnPropertyChanged;
        }

        /// <summary>
        /// Beschreibung der Bedingung.
        /// </summary>
        public string Header {
            get { return this.m_header; }
            set {
                // Raise PropertyChanged only when the value actually changes.
                if (value != this.m_header) {
                    this.m_header = value;
                    this.firePropertyChangedEvent(m_headerArgs);
                }
            }
        }

        /// <summary>
        /// Einheit der Bedingung.
        /// </summary>
        public string HeaderUnit {
            get { return this.m_headerUnit; }
            protected set
            {
                // This is an ordinal comparison that also handles null; unchanged units raise no
                // event.
                if (!string.Equals(this.m_headerUnit, value))
                {
                    this.m_headerUnit = value;
                    this.firePropertyChangedEvent(m_headerUnitArgs);
                }
            }
        }

        /// <summary>
        /// Aktuell ausgewähltes Element.
        /// </summary>
        object IFilterCondition.SelectedItem {
            get { return this.SelectedItem; }
        }

        /// <summary>
        /// Gibt an, ob die Bedingung in den Suchkriterien berücksichtigt wird.
        /// </summary>
        bool IFilterCondition.IsEnabled {
            get { return this.IsEnabled; }
        }

        /// <summary><inheritdoc/></summary>
        protected override void OnViewCurrentChanged(object sender, EventArgs args) {
            // Every item in View must be a LinearFilterConditionComboBoxItem, or this cast throws.
            // A null current item clears the selection.
            var selectedItem = (LinearFilterConditionComboBoxItem)this.View.CurrentItem;
            this.SelectedItem = selectedItem is null ? null : selectedItem.Content;
        }

        /// <summary><inheritdoc/></summary>
        protected override MeasurementComboBoxItemViewModel<Linear> createComboBoxItem(Linear content) {
            // The item takes the Unit that is current at creation time; items created earlier keep
            // their own unit.
            return new LinearFilterConditionComboBoxItem {
                Content = content,
                Unit = this.Unit,
            };
        }

        /// <summary>
        /// Erzeugt eine Bindung von <see cref="Unit"/>.Shortcut zu <see cref="HeaderUnit"/>.
        /// </summary>
        /// <returns>
        /// Binding von <see cref="HeaderUnit"/>.
        /// </returns>
        private LambdaBinding createUnitToHeaderUnitBinding() {
            // Unit is read as Unit.Symbol, so a null Unit would make the binding fail.
            return LambdaBinding.BindOneWay(
                () => this.Unit.Symbol,
                () => this.HeaderUnit);
        }

        /// <summary>
        /// Konstante <see cref="PropertyChangedEventArgs"/>.
        /// </summary>
        private static readonly System.ComponentModel.PropertyChangedEventArgs m_headerArgs = LambdaHelper.CreatePropertyChangedArgs<LinearFilterCondition>(o => o.Header);

        /// <summary>
        /// Konstante <see cref="PropertyChangedEventArgs"/>.
        /// </summary>
        private static readonly System.ComponentModel.PropertyChangedEventArgs m_headerUnitArgs = LambdaHelper.CreatePropertyChangedArgs<LinearFilterCondition>(o => o.HeaderUnit);

        #region IFilterCondition Implementation
        /// <summary>
        /// Tritt nach einer Änderung von <see cref="IsEnabled"/> oder <see cref="SelectedItem"/> auf.
        /// </summary>
        [Obsolete("-> PropertyChanged")]
        public event EventHandler ConditionChanged;

        /// <summary>
        /// Löst <see cref="ConditionChanged"/> aus.
        /// </summary>
        [Obsolete("-> PropertyChanged")]
        protected void fireConditionChanged() {
            // The handler is copied before the null check, so an unsubscribe on another thread
            // cannot cause a null call.
            this.ConditionChanged?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>
        /// Behandelt die Ereignisse durch Änderung von Eigenschaften.
        /// </summary>
        /// <param name="sender">
        /// Gibt an, woher der Aufruf stammt.
        /// </param>
        /// <param name="args">
        /// Eventargs.
        /// </param>
        [Obsolete("Eigene Eigenschaftsänderungen anschauen ist unschön.")]
        private void OnPropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs args) {
            string propertyName = args.PropertyName;
            // Only IsEnabled and SelectedItem affect matching; other property changes do not
            // re-run filters.
            if ((propertyName == nameof(this.IsEnabled)) || (propertyName == nameof(this.SelectedItem))) {
                this.fireConditionChanged();
            }
        }

        /// <summary>
        /// Schablone für eine Instanz auf <see cref="LinearFilterCondition"/>
        /// um den Quellcode für die Anwendungsoberfläche zu vereinfachen.
        /// </summary>
        protected class LinearFilterConditionComboBoxItem : MeasurementComboBoxItemViewModel<Linear>
        {
            /// <summary>
            /// Textabschnitt der ComboBox, der dem Benutzer angezeigt wird.
            /// </summary>
            public override string DisplayText {
                get {
                    // The text follows the item's own Unit, for example a 200 mm value shown in
                    // cm.
                    return MeasurementExtensions.Format<Linear>(this.Content, this.Unit);
                }
            }
        }
        #endregion
    }
}
