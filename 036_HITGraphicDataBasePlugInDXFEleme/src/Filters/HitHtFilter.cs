/*
 * Decides which HT element wrappers stay visible in the element list. Each wrapper's Name is
 * parsed with HTElementProvider and checked against four user-editable conditions: main type HT1
 * to HT5, insulating width HP or SP, height 16 to 50 cm, and a regular expression on the name.
 * Each condition sits behind a property whose setter moves the ConditionChanged subscription from
 * the old object to the new one and raises PropertyChanged and then ConditionChanged. A change
 * inside a condition, or a replaced condition, therefore reaches the filter's listeners. Match
 * ANDs the four checks, and a disabled condition lets every element pass.
 */
using System.ComponentModel;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Data;
using FentaVan.Extensions;
using SellaVia.Measurement;
using HIT.Contract;
using HIT.Data;
using HIT.Data.Graphic;
using HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Elements;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Filters {
    /// <summary>
    /// Filter fuer die Elementart HT.
    /// </summary>
    internal sealed class HitHtFilter : AbstractHitFilter<HitElementWrapper>, INotifyPropertyChanged {
        /// <summary>
        /// Component ModelBinding des Condition.
        /// </summary>
        private FilterCondition m_mainTypeCondition;

        /// <summary>
        /// Component ModelBinding des Condition.
        /// </summary>
        private FilterCondition m_insulatingWidthCondition;

        /// <summary>
        /// Component ModelBinding des Condition.
        /// </summary>
        private LinearFilterCondition m_heightCondition;

        /// <summary>
        /// Component ModelBinding des Condition.
        /// </summary>
        private FilterRegExCondition m_RegExCondition;

        /// <summary>
        /// Initialisiert eine neue Instanz der <see cref="HitHtFilter"/> Klasse.
        /// </summary>
        public HitHtFilter() {
            // The choices form a view over a fixed string array. Match compares the selection with
            // the MainType parsed from the name. Assigning through the property, not the field,
            // also subscribes to the condition's ConditionChanged.
            this.MainTypeCondition = new FilterCondition {
                Header = PluginResource.MainType,
                View = CollectionViewSource.GetDefaultView(new[] { "HT1", "HT2", "HT3", "HT4", "HT5" })
            };
            // The choices are enum values, not text. Match compares them as objects with the
            // parsed InsulatingWidth, so a string "HP" would never be equal.
            this.InsulatingWidthCondition = new FilterCondition {
                Header = PluginResource.InsulatingWidth,
                View = CollectionViewSource.GetDefaultView(new[] { EInsulatingWidth.HP, EInsulatingWidth.SP })
            };
            // Only Header is set in the initializer. The property setter then runs and overwrites
            // Unit with LinearUnit.
            this.HeightCondition = new LinearFilterCondition {
                Header = PluginResource.Height
            };
            // This must come after the assignment above, because the HeightCondition setter has
            // just set Unit to LinearUnit and this line replaces it with centimetres. It also
            // comes before Items, because createComboBoxItem in LinearFilterCondition copies the
            // current Unit into each item it builds.
            this.HeightCondition.Unit = Linear.cm;
            // Enumerable.Range(16, 35) yields the 35 integers 16 to 50. Each one becomes a double
            // and then a centimetre measurement, so the list offers 16 cm to 50 cm in 1 cm steps.
            this.HeightCondition.Items = Enumerable.Range(16, 35).Convert(i => (double)i).
                    Convert(h => MeasurementBase<Linear, MeasurementUnit<Linear>>.Create(h, Linear.cm));
            // This condition is assigned last, and like the others it goes through its property
            // setter so that its changes reach this filter.
            this.RegExCondition = new FilterRegExCondition();
        }

        /// <summary>
        /// Gibt an, ob der Filter für X-Elemente freigeschaltet wurde.
        /// </summary>
        public override bool IsXEnabled { get; set; }

        /// <summary>
        /// Injiziert einen aktuell gesetzen Datenbanknamen.
        /// </summary>
        public override string DataBase {
            // The injected database name is discarded, since none of the HT conditions depends on
            // it.
            set {
            }
        }

        /// <summary>
        /// Bedingung für den Elementtyp "HT".
        /// </summary>
        public FilterCondition MainTypeCondition {
            get { return this.m_mainTypeCondition; }

            set {
                // Assigning the same instance again changes nothing and raises no events.
                if (!ReferenceEquals(value, this.m_mainTypeCondition)) {
                    if (!ReferenceEquals(this.m_mainTypeCondition, null)) {
                        // The old condition is detached so that it no longer triggers this filter
                        // after being replaced.
                        this.m_mainTypeCondition.ConditionChanged -= OnMainTypeConditionChanged;
                    }

                    this.m_mainTypeCondition = value;

                    if (!ReferenceEquals(this.m_mainTypeCondition, null)) {
                        // Null is accepted as a value, and only a non-null condition is
                        // subscribed.
                        this.m_mainTypeCondition.ConditionChanged += OnMainTypeConditionChanged;
                    }

                    // PropertyChanged goes first to update bindings, then ConditionChanged tells
                    // listeners to run Match again with the new condition.
                    this.firePropertyChangedEvent(m_mainTypeConditionArgs);
                    this.fireConditionChanged();
                }
            }
        }

        /// <summary>
        /// Bedingung für die Tafelbreite innerhalb Beta 80 und Beta 120.
        /// </summary>
        public FilterCondition InsulatingWidthCondition {
            get { return this.m_insulatingWidthCondition; }

            set {
                // This follows the same replace, resubscribe and notify pattern as
                // MainTypeCondition.
                if (!ReferenceEquals(value, this.m_insulatingWidthCondition)) {
                    if (!ReferenceEquals(this.m_insulatingWidthCondition, null)) {
                        this.m_insulatingWidthCondition.ConditionChanged -= OnInsulatingWidthConditionChanged;
                    }

                    this.m_insulatingWidthCondition = value;

                    if (!ReferenceEquals(this.m_insulatingWidthCondition, null)) {
                        this.m_insulatingWidthCondition.ConditionChanged += OnInsulatingWidthConditionChanged;
                    }

                    this.firePropertyChangedEvent(m_insulatingWidthConditionArgs);
                    this.fireConditionChanged();
                }
            }
        }

        /// <summary>
        /// Bedingung für die Elementhöhe von 16 cm bis 50 cm.
        /// </summary>
        public LinearFilterCondition HeightCondition {
            get { return this.m_heightCondition; }

            set {
                // This follows the same pattern, plus a unit reset for a non-null condition.
                if (!ReferenceEquals(value, this.m_heightCondition)) {
                    if (!ReferenceEquals(this.m_heightCondition, null)) {
                        this.m_heightCondition.ConditionChanged -= OnHeightConditionChanged;
                    }

                    this.m_heightCondition = value;

                    if (!ReferenceEquals(this.m_heightCondition, null)) {
                        this.m_heightCondition.ConditionChanged += OnHeightConditionChanged;
                        // Every assignment forces the unit to LinearUnit. A caller that wants
                        // another unit must set it afterwards, as the constructor does with
                        // centimetres.
                        this.m_heightCondition.Unit = this.LinearUnit;
                    }

                    this.firePropertyChangedEvent(m_heightConditionArgs);
                    this.fireConditionChanged();
                }
            }
        }

        /// <summary>
        /// Bedingung für den RegEx-Wert des Suchfilters.
        /// </summary>
        public FilterRegExCondition RegExCondition {
            get { return this.m_RegExCondition; }

            set {
                if (!ReferenceEquals(value, this.m_RegExCondition)) {
                    if (!ReferenceEquals(this.m_RegExCondition, null)) {
                        this.m_RegExCondition.ConditionChanged -= OnRegExConditionChanged;
                    }

                    this.m_RegExCondition = value;

                    if (!ReferenceEquals(this.m_RegExCondition, null)) {
                        this.m_RegExCondition.ConditionChanged += OnRegExConditionChanged;
                    }

                    this.firePropertyChangedEvent(m_RegExConditionArgs);
                    this.fireConditionChanged();
                }
            }
        }

        /// <summary>
        /// Entscheidet ob das Element die implementierten Bedingungen erfüllt.
        /// </summary>
        /// <param name="element">
        /// Das zu prüfenden Element.
        /// </param>
        public override bool Match(HitElementWrapper element) {
            // A new provider is created on every call. Names it cannot parse are rejected before
            // any condition is read.
            var isHtElement = new HTElementProvider();
            if (!isHtElement.CanProvide(element.Name)) {
                return false;
            }

            var htData = isHtElement.Provide(element.Name);

            var isMainType = !this.MainTypeCondition.IsEnabled ||
                               Equals(htData.MainType, this.MainTypeCondition.SelectedItem);
            // The selected item is compared as an object, so an enabled condition with no selection
            // matches no element.
            var isAlloy = !this.InsulatingWidthCondition.IsEnabled ||
                               Equals(htData.InsulatingWidth, this.InsulatingWidthCondition.SelectedItem);
            // The selection is converted to millimetres before comparison with the parsed height.
            // Choosing 20 cm gives 200, which matches an element whose parsed Height is 200.
            var isHeight = !this.HeightCondition.IsEnabled ||
                               (this.HeightCondition.SelectedItem.get_Value(Linear.mm).Equals(htData.Height));
            // The && short-circuits, so an enabled condition with an invalid pattern rejects every
            // element without calling Regex.IsMatch. The pattern is matched against the full
            // wrapper Name.
            var isRegExMatch = !this.RegExCondition.IsEnabled ||
                               (this.RegExCondition.IsFilterValid &&
                               Regex.IsMatch(element.Name, this.RegExCondition.RegExPattern));
            // An element passes only when all four checks hold. Match reads IsEnabled on every
            // condition, so all four properties must be set.
            return isMainType && isAlloy && isHeight && isRegExMatch;
        }

        /// <summary>
        /// Löst <see cref="ConditionChanged"/> aus.
        /// </summary>
        private void OnMainTypeConditionChanged(object sender, System.EventArgs e) {
            // These four handlers forward a change inside a child condition as this filter's
            // ConditionChanged, so listeners run Match again.
            this.fireConditionChanged();
        }

        /// <summary>
        /// Löst <see cref="ConditionChanged"/> aus.
        /// </summary>
        private void OnInsulatingWidthConditionChanged(object sender, System.EventArgs e) {
            this.fireConditionChanged();
        }

        /// <summary>
        /// Löst <see cref="ConditionChanged"/> aus.
        /// </summary>
        private void OnHeightConditionChanged(object sender, System.EventArgs e) {
            this.fireConditionChanged();
        }

        /// <summary>
        /// Löst <see cref="ConditionChanged"/> aus.
        /// </summary>
        private void OnRegExConditionChanged(object sender, System.EventArgs e) {
            this.fireConditionChanged();
        }

        /// <summary>
        /// Konstante <see cref="PropertyChangedEventArgs"/>.
        /// </summary>
        private static readonly PropertyChangedEventArgs m_mainTypeConditionArgs = 
                        EventExtensions.CreatePropertyChangedArgs<HitHtFilter>(o => o.MainTypeCondition);

        /// <summary>
        /// Konstante <see cref="PropertyChangedEventArgs"/>.
        /// </summary>
        private static readonly PropertyChangedEventArgs m_insulatingWidthConditionArgs = 
                        EventExtensions.CreatePropertyChangedArgs<HitHtFilter>(o => o.InsulatingWidthCondition);

        /// <summary>
        /// Konstante <see cref="PropertyChangedEventArgs"/>.
        /// </summary>
        private static readonly PropertyChangedEventArgs m_heightConditionArgs = 
                        EventExtensions.CreatePropertyChangedArgs<HitHtFilter>(o => o.HeightCondition);

        /// <summary>
        /// Konstante <see cref="PropertyChangedEventArgs"/>.
        /// </summary>
        private static readonly PropertyChangedEventArgs m_RegExConditionArgs = 
                        EventExtensions.CreatePropertyChangedArgs<HitHtFilter>(o => o.RegExCondition);
    }
}
