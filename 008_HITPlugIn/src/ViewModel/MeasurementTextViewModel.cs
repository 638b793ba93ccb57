using System;
using System.ComponentModel;
using Hardcodet.Util.Dependencies;
using SellaVia.Measurement;

namespace HIT.PlugIn.ViewModel {
	/// <summary>
	/// Stellt die Grundlagen für die Anzeige von Werten mit einer Maßeinheit bereit.
	/// </summary>
	public class MeasurementTextViewModel : TextViewModel {
		#region Bindings
		/// <summary>
		/// The key differs from the base key "Text-&gt;Value", so the base binding is removed by
		/// the base key, then the two-way binding is added under this one.
		/// </summary>
		protected const string TextToValueBindingKey = "Text<->Value";
		protected const string UnitToTextBindingKey = "Unit->Text";
		protected const string UnitToValueBindingKey = "Unit->Value";
		protected const string UnitToHeaderUnitBindingKey = "Unit->HeaderUnit";
		#endregion

		#region properties
		#region unit

		private static readonly PropertyChangedEventArgs m_unitArgs = LambdaHelper.CreatePropertyChangedArgs<MeasurementTextViewModel>(o => o.Unit);

		private MeasurementUnit m_unit;

		/// <summary>
		/// Gibt die Maßeinheit zurück welche bei der Anzeige verwendet wird.
		/// </summary>
		public MeasurementUnit Unit {
			get { return m_unit; }
			set {
				if(!Equals(m_unit, value)) {
					m_unit = value;
					firePropertyChangedEvent(m_unitArgs);
				}
			}
		}
		#endregion
		#region header unit

		private static readonly PropertyChangedEventArgs m_headerUnitArgs = LambdaHelper.CreatePropertyChangedArgs<MeasurementTextViewModel>(o => o.HeaderUnit);

		private string m_headerUnit = string.Empty;

		/// <summary>
		/// Gets the symbol of <see cref="Unit"/> if the unit is not <c>null</c>
		/// otherwise an empty string.
		/// </summary>
		/// <value>
		/// The symbol of the unit or an empty string.
		/// </value>
		public string HeaderUnit {
			get { return m_headerUnit; }
			protected set {
				if(!string.Equals(m_headerUnit, value)) {
					m_headerUnit = value;
					firePropertyChangedEvent(m_headerUnitArgs);
				}
			}
		}
		#endregion
		#region value

		/// <summary>
		/// Gets or sets the value.
		/// </summary>
		/// <value>
		/// The value.
		/// </value>
		public new IMeasureable Value {
			get {
				return (IMeasureable)base.Value;
			}
			set {
				if(!Equals(base.Value, value)) {
					base.Value = value;
				}
			}
		}
		#endregion
		#endregion

		/// <summary>
		/// Initializes a new instance of the <see cref="MeasurementTextViewModel"/> class.
		/// </summary>
		public MeasurementTextViewModel() {
			// replace text-to-value binding
			m_bindings[TextViewModel.TextToValueBindingKey].Dispose();
			// The base constructor has already added a one-way binding that calls
			// ConvertTextToValue, which this class makes throw. It must be disposed and removed
			// before the two-way binding replaces it.
			m_bindings.Remove(TextViewModel.TextToValueBindingKey);
			m_bindings.Add(TextToValueBindingKey, createTextToValueBinding());

			m_bindings.Add(UnitToTextBindingKey, createUnitToTextBinding());
			m_bindings.Add(UnitToValueBindingKey, createUnitToValueBinding());
			m_bindings.Add(UnitToHeaderUnitBindingKey, createUnitToHeaderUnitBinding());
		}

		/// <summary>
		/// Not supported; text is converted by <see cref="ConvertTextToMeasureable"/>.
		/// </summary>
		/// <param name="text">The text.</param>
		/// <exception cref="NotSupportedException">Always thrown.</exception>
		protected sealed override object ConvertTextToValue(string text) {
			throw new NotSupportedException();
		}

		/// <summary>
		/// Erzeugt die Bindung zwischen <see cref="Text" /> und <see cref="Value" />.
		/// </summary>
		/// <returns>Erzeugte Bindung.</returns>
		private LambdaBinding createTextToValueBinding() {
			return LambdaBinding.BindTwoWay(() => Text, () => Value, ConvertTextToMeasureable, ConvertMeasureableToText);
		}

		/// <summary>
		/// Erzeugt die Bindung zwischen <see cref="Unit" /> und <see cref="Text" />.
		/// </summary>
		/// <returns>Erzeugte Bindung.</returns>
		private LambdaBinding createUnitToTextBinding() {
			// When the unit changes, the existing Value is reformatted in the new unit.
			return LambdaBinding.BindOneWay(() => Unit, () => Text, (unit) => ConvertMeasureableToText(Value));
		}

		/// <summary>
		/// Erzeugt die Bindung zwischen <see cref="Unit" /> und <see cref="Value" />.
		/// </summary>
		/// <returns>Erzeugte Bindung.</returns>
		private LambdaBinding createUnitToValueBinding() {
			// When the unit changes, the current Text is also reparsed in the new unit. Both
			// bindings react to the same change, so the final Value depends on the order in which
			// they run.
			return LambdaBinding.BindOneWay(() => Unit, () => Value, (unit) => ConvertTextToMeasureable(Text));
		}

		/// <summary>
		/// Erzeugt die Bindung zwischen <see cref="Unit" /> und <see cref="HeaderUnit" />.
		/// </summary>
		/// <returns>Erzeugte Bindung.</returns>
		private LambdaBinding createUnitToHeaderUnitBinding() {
			// Follows the path through Unit, so HeaderUnit tracks the symbol of whichever unit is
			// currently set.
			return LambdaBinding.BindOneWay(() => Unit.Symbol, () => HeaderUnit);
		}

		/// <summary>
		/// Parses the specified value.
		/// </summary>
		/// <param name="text">The value. Maybe <c>null</c>.</param>
		/// <returns>The parsed value. Maybe <c>null</c>.</returns>
		protected IMeasureable ConvertTextToMeasureable(string text) {
			// Without a unit the text cannot be interpreted, so Value becomes null.
			if(Unit == null) {
				return null;
			}

			return Unit.Parse(text);
		}

		/// <summary>
		/// Converts the specified <paramref name="measureable"/> to text.
		/// </summary>
		/// <param name="measureable">The <see cref="IMeasureable"/>. Maybe <c>null</c>.</param>
		/// <returns>Text value of the measurement. <see cref="String.Empty"/> if <paramref name="measureable"/> is <c>null</c>,
		/// calls <c>ToString()</c> if <see cref="Unit"/> is <c>null</c>, otherwise the formatted value.</returns>
		protected string ConvertMeasureableToText(IMeasureable measureable) {
			// no value is set
			if(measureable == null) {
				return string.Empty;
			}

			// no unit is set
			if(Unit == null) {
				// Falls back to the value's own ToString when no unit is set to format it with.
				return measureable.ToString();
			}

			return measureable.Format(Unit);
		}
	}
}
