/*
 * Decides which SC element wrappers stay visible in the element list. ScTypeInfo.FromElementName
 * parses each wrapper's Name, and the result is checked against four user-editable conditions:
 * main type SDV, SMV or SZV, insulating width HP or SP, height 18 to 28 cm in 2 cm steps, and a
 * regular expression on the name. The condition properties swap ConditionChanged subscriptions
 * when replaced and raise PropertyChanged followed by ConditionChanged. Handlers also forward
 * changes made inside a condition. Match combines the four checks with AND, and a disabled
 * condition passes every element.
 */
using System.ComponentModel;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Data;
using FentaVan.Extensions;
using SellaVia.Measurement;
using HIT.Contract;
using HIT.Data;
using HIT.Data.Graphic.Sc;
using HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Elements;
using Hardcodet.Util.Dependencies;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Filters {
    /// <summary>
    /// Filter für die Elementart SC.
    /// </summary>
    internal sealed class HitScFilter : AbstractHitFilter<HitElementWrapper>, INotifyPropertyChanged {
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
        /// Initialisiert eine neue Instanz der <see cref="HitScFilter"/> Klasse.
        /// </summary>
        public HitScFilter() {
            // The main type choices are fixed strings. Match compares them as objects with the
            // MainType that ScTypeInfo reads from the name.
            this.MainTypeCondition = new FilterCondition {
                Header = PluginResource.MainType,
                View = CollectionViewSource.GetDefaultView(new[] { "SDV", "SMV", "SZV" })
            };
            // Enum values are offered here, so the selection compares equal to the parsed
            // InsulatingWidth only as an EInsulatingWidth.
            this.InsulatingWidthCondition = new FilterCondition {
                Header = PluginResource.InsulatingWidth,
                View = CollectionViewSource.GetDefaultView(new[] { EInsulatingWidth.HP, EInsulatingWidth.SP })
            };
            // The setter invoked by this assignment sets Unit to LinearUnit. The next line
            // replaces that.
            this.HeightCondition = new LinearFilterCondition {
                Header = PluginResource.Height
            };
            // Centimetres must be set after the HeightCondition assignment, which would otherwise
            // leave LinearUnit, and before Items, because createComboBoxItem copies the current
            // Unit into every item.
            this.HeightCondition.Unit = Linear.cm;
            // Index i from 0 to 5 maps to i * 2 + 18, giving 18, 20, 22, 24, 26 and 28. These six
            // heights are offered in centimetres.
            this.HeightCondition.Items = Enumerable.Range(0, 6).Convert(i => (double)(i * 2 + 18)).
                    Convert(h => MeasurementBase<Linear, MeasurementUnit<Linear>>.Create(h, Linear.cm));
            // The regex condition is wired like the others through its property setter.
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
            // The database name is ignored, since the SC conditions do not use it.
            set {
            }
        }

        /// <summary>
        /// Bedingung für den Elementtyp "SC".
        /// </summary>
        public FilterCondition MainTypeCondition {
            get { return this.m_mainTypeCondition; }

            set {
                // A repeated assignment of the same instance neither resubscribes nor fires
                // events.
                if (!ReferenceEquals(value, this.m_mainTypeCondition)) {
                    if (!ReferenceEquals(this.m_mainTypeCondition, null)) {
                        // Detaching first stops a replaced condition from still raising this
                        // filter's ConditionChanged.
                        this.m_mainTypeCondition.ConditionChanged -= OnMainTypeConditionChanged;
                    }

                    this.m_mainTypeCondition = value;

                    if (!ReferenceEquals(this.m_mainTypeCondition, null)) {
                        // A null condition is stored without a subscription.
                        this.m_mainTypeCondition.ConditionChanged += OnMainTypeConditionChanged;
                    }

                    // Bindings learn of the new object first, then filter listeners are asked to
                    // run Match again.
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
                // This uses the same swap, subscribe and notify sequence as MainTypeCondition.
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
        /// Bedingung für die Elementhöhe von 18 cm bis 28 cm.
        /// </summary>
        public LinearFilterCondition HeightCondition {
            get { return this.m_heightCondition; }

            set {
                // This is the same sequence, extended with a unit reset.
                if (!ReferenceEquals(value, this.m_heightCondition)) {
                    if (!ReferenceEquals(this.m_heightCondition, null)) {
                        this.m_heightCondition.ConditionChanged -= OnHeightConditionChanged;
                    }

                    this.m_heightCondition = value;

                    if (!ReferenceEquals(this.m_heightCondition, null)) {
                        this.m_heightCondition.ConditionChanged += OnHeightConditionChanged;
                        // The unit is reset to LinearUnit on each non-null assignment, overriding
                        // any unit the incoming condition carried.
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
                // This is the same sequence for the regex condition.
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
            // Names that ScTypeInfo cannot parse yield null and are rejected at once, before any
            // condition is evaluated.
            var typeInfo = ScTypeInfo.FromElementName(element.Name);
            if (ReferenceEquals(typeInfo, null)) {
                return false;
            }
            
            var isMainType = !this.MainTypeCondition.IsEnabled ||
                             Equals(typeInfo.MainType, this.MainTypeCondition.SelectedItem);
            // The selected item is compared as an object, so an enabled condition with no selection
            // matches no element.
            var isInsulatingWidth = !this.InsulatingWidthCondition.IsEnabled ||
                               Equals(typeInfo.InsulatingWidth, this.InsulatingWidthCondition.SelectedItem);
            // The selected height is converted to millimetres and compared with == against the
            // parsed Height. Selecting 22 cm gives 220, so only elements with a parsed Height of
            // 220 pass.
            var isHeight = !this.HeightCondition.IsEnabled ||
                           (typeInfo.Height == this.HeightCondition.SelectedItem.get_Value(Linear.mm));
            // When enabled, the pattern must first be valid. Short-circuiting skips Regex.IsMatch
            // otherwise, so an invalid pattern hides every element. The match runs on the whole
            // wrapper Name.
            var isRegExMatch = !this.RegExCondition.IsEnabled ||
                               (this.RegExCondition.IsFilterValid &&
                               Regex.IsMatch(element.Name, this.RegExCondition.RegExPattern));
            // All four checks must hold. Each condition's IsEnabled is read unconditionally, so
            // every condition property needs a value before Match runs.
            return isMainType && isInsulatingWidth && isHeight && isRegExMatch;
        }

        /// <summary>
        /// Löst <see cref="ConditionChanged"/> aus.
        /// </summary>
        private void OnMainTypeConditionChanged(object sender, System.EventArgs e) {
            // Each handler relays a change inside its child condition as this filter's
            // ConditionChanged, prompting listeners to filter again.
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
                                EventExtensions.CreatePropertyChangedArgs<HitScFilter>(o => o.MainTypeCondition);

        /// <summary>
        /// Konstante <see cref="PropertyChangedEventArgs"/>.
        /// </summary>
        private static readonly PropertyChangedEventArgs m_insulatingWidthConditionArgs = 
                                EventExtensions.CreatePropertyChangedArgs<HitScFilter>(o => o.InsulatingWidthCondition);

        /// <summary>
        /// Konstante <see cref="PropertyChangedEventArgs"/>.
        /// </summary>
        private static readonly PropertyChangedEventArgs m_heightConditionArgs = 
                                EventExtensions.CreatePropertyChangedArgs<HitScFilter>(o => o.HeightCondition);

        /// <summary>
        /// Konstante <see cref="PropertyChangedEventArgs"/>.
        /// </summary>
        private static readonly PropertyChangedEventArgs m_RegExConditionArgs = 
                                EventExtensions.CreatePropertyChangedArgs<HitScFilter>(o => o.RegExCondition);
    }
}
